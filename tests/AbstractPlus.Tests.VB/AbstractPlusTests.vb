Imports AbstractPlus
Imports AbstractPlus.Common

''' <summary>
''' Part 001: the program's start on databases made from the shipped scripts, through its own
''' classes: MyConfig and the app configuration, the splash's start-up steps, Main's globals, the
''' first user made by EditUsers and that user's first login (the default password changed).
''' </summary>
Public Class AbstractPlusTests

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    Private Shared Function Member(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetProperty(name, Flags).GetValue(target)
    End Function

    Private Shared Sub Click(ByVal target As Object, ByVal handler As String)
        target.GetType().GetMethod(handler, Flags).Invoke(target, New Object() {target, EventArgs.Empty})
    End Sub

    Private Shared Function Resource(ByVal name As String) As String
        Return New Resources.ResourceManager("AbstractPlus.Resources", GetType(Splash).Assembly).GetString(name)
    End Function

    <Fact>
    Public Sub FirstStartMakesAUserWhoLogsIn()
        Dim captions As New List(Of String)
        Dim dismiss As Timer = DismissMessageBoxes(captions)

        Dim folder As String = TestDatabases.Create()
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        MyConfig.Initialize(Path.Combine(folder, "MyConfig.cfg"))
        ' A second MyConfig read in a process merges into the first: this start's folder is set.
        MyConfig.SetOption("AccessDatabasePath", folder)
        AppConfiguration.LoadAppConfig()
        ' The program makes its connection strings once a process, from MyConfig.
        GlobalVariables.dbConnection = Nothing

        Dim splash As New Splash()
        splash.Show()
        Assert.Equal(folder, GlobalVariables.g_AccessDatabasePath)
        Dim main As Type = GetType(Splash).Assembly.GetType("AbstractPlus.Main")
        Assert.True(CBool(main.GetMethod("InitProgramGlobals", Flags).Invoke(Nothing, Nothing)))
        Assert.Equal(0, GlobalVariables.objDBManager.GetUserCount())

        Dim users As New EditUsers()
        users.Show()
        CType(Member(users, "txtUser"), TextBox).Text = "Test Registrar"
        CType(Member(users, "txtUserID"), TextBox).Text = "TESTER"
        CType(Member(users, "txtInitals"), TextBox).Text = "TRG"
        Click(users, "btnAdd_Click")
        users.Close()
        Assert.Equal(1, GlobalVariables.objDBManager.GetUserCount())

        ' The security questions a first login asks for are a dialog of their own.
        GlobalVariables.objApp.ChallengeQuestions = 0
        Dim login As New LoginForm()
        login.Show()
        CType(Member(login, "txtUsername"), TextBox).Text = "TESTER"
        CType(Member(login, "txtPassword"), TextBox).Text = Resource("DefaultUserPswd")
        Click(login, "btnChange_Click")
        CType(Member(login, "txtNewPassword"), TextBox).Text = "Registrar2026"
        CType(Member(login, "txtConfirmPassword"), TextBox).Text = "Registrar2026"
        Click(login, "btnOK_Click")
        Assert.True(GlobalVariables.g_bLogOnSuccessful)
        Assert.Equal("TESTER", GlobalVariables.g_UserInfo.UserID)
        Assert.Equal("TRG", GlobalVariables.g_UserInfo.Initials)

        ' A later login takes the changed password, also where strong passwords are not enforced.
        GlobalVariables.g_bLogOnSuccessful = False
        GlobalVariables.objApp.EnforceStgPswd = False
        login = New LoginForm()
        login.Show()
        CType(Member(login, "txtUsername"), TextBox).Text = "TESTER"
        CType(Member(login, "txtPassword"), TextBox).Text = "Registrar2026"
        Click(login, "btnOK_Click")
        splash.Close()
        dismiss.Stop()
        Assert.True(GlobalVariables.g_bLogOnSuccessful)
        ' The only message allowed is the EDITS version check's: the test reads EDITS50.dll beside
        ' the test runner, not beside the program.
        Assert.All(captions, Sub(c) Assert.Equal(Resource("VerCheckVersionDLLTitle"), c))
    End Sub

End Class
