' Builds and lays out the collapsible sections of the main abstract panel. CreateSectionPanel adds
' one Panel per section row, each with a clickable heading label, and then sizes each panel from
' the number of fields loaded into it. Clicking a heading toggles its panel between 30 pixels and
' the full height stored in the panel's Tag. RepositionControls then restacks every later panel
' directly below the one before it. The staging-library flag is set while sections are created and
' is passed to every field load.
#Region " Imports "


Imports Microsoft.Win32
Imports AbstractPlus.Common
Imports AbstractPlus.DAL
Imports AbstractPlus.Utility
Imports CsvTools
Imports Stimulsoft
Imports System.Drawing.Printing
Imports ICSharpCode.SharpZipLib.Zip

Imports AbstractPlus.Logger
Imports AbstractPlus.EditHelper
Imports AbstractPlus.Entities

#End Region

Partial Module Abstract

    Public TNMEdition As Object
    ''' <summary>
    ''' Set by CreateSectionPanel from TNM9_Method.ShowTNM9Library for the current display, before
    ''' any section's fields are loaded.
    ''' </summary>
    Public enable2018StagingLibrary As Boolean

    Public tnm9_SchemaAJCCObj As TNM9_SchemaAJCC = New TNM9_SchemaAJCC()

    Public MTypeRecordFields As DataTable = New DataTable("MTypeRecordField")

    Public absLock As AbstractLock = New AbstractLock()


    Public blnFireLostFocusTNM As Boolean = True
    Public blnFireLostFocus As Boolean = True
    Public blnFireGotFocus As Boolean = True

    Private bClick As Boolean
    Private HideMessage As Boolean

#Region " Create Fields "


    ''' <summary>
    ''' The sender is a heading label, and its parent panel's Tag holds the expanded height set by
    ''' CreateSectionPanel. The first two characters of the heading text are treated as the expand
    ''' or collapse marker and are replaced on every click. For example, a panel with Tag 180 and
    ''' height 180 drops to 30, and the next click restores 180.
    ''' </summary>
    Sub SectionHeader_Click(sender As Object, e As EventArgs)
        Try
            Dim tmpReg As Panel = sender.Parent
            Dim tmpHeight As Integer = Integer.Parse(tmpReg.Tag.ToString())
            ' A count of one means the panel holds only its heading label, so there is nothing to
            ' expand.
            If tmpReg.Controls.Count > 1 Then
                If tmpReg.Height > 30 Then
                    tmpReg.Height = 30
                    sender.text = "+ " + sender.text.substring(2)
                Else
                    tmpReg.Height = tmpHeight
                    sender.text = "- " + sender.text.substring(2)
                End If
            Else
                MessageBox.Show("Section Header doesn't have any item" & vbCrLf & vbCrLf & sender.text.substring(2).trim, "Section Header", MessageBoxButtons.OK)
                sender.text = "+ " + sender.text.substring(2)
            End If
            ' Heights have changed, so the panels below this one must be moved to close or open
            ' the gap.
            RepositionControls(tmpReg.Name)
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.SectionHeader_Click", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Only direct children of g_pnlMain that have exactly the main panel's type are collected, in
    ''' control-collection order, and that order decides the stacking. An empty name means the first
    ''' panel. With no panels at all, indexing the list throws, and the error is logged and
    ''' rethrown.
    ''' </summary>
    Public Sub RepositionControls(Optional sPnllName As Object = "")
        Dim tPanel As Type
        Dim pnl As New Panel
        Dim pnlIndex As Integer = 0

        Try
            'select the right type.  In this case I'm using the Panel type
            tPanel = GlobalVariables.g_pnlMain.GetType()

            Dim talbePanels As List(Of Panel) = New List(Of Panel)()

            'loop through the selected panels and do our stuff
            GlobalVariables.g_pnlMain.ScrollControlIntoView(GlobalVariables.g_pnlMain.Controls(0))
            For Each c As Control In GlobalVariables.g_pnlMain.Controls
                ' The type is compared exactly, so subclasses of Panel are not included.
                If c.GetType() Is tPanel Then
                    talbePanels.Add(c)
                    Debug.WriteLine(c.Name & " Top " & c.Top & " Height " & c.Height & " Bottom " & c.Bottom)
                End If
            Next

            'check to see if you passed in a panel name
            If sPnllName = "" Then sPnllName = talbePanels(0).Name

            'perform some code to handle the panel you wish to jump to
            If GlobalVariables.g_pnlMain.Controls.Find(sPnllName, True).Length > 0 Then
                pnl = GlobalVariables.g_pnlMain.Controls.Find(sPnllName, True)(0)
            End If

            'find the current panel index
            For Each tmpItem As Panel In talbePanels
                ' If the name is not found, pnl stays a new panel outside the list. The index then
                ' reaches the list count, and the loop below moves nothing.
                If tmpItem Is pnl Then
                    Exit For
                End If
                pnlIndex += 1
            Next

            Dim tmpPanel As Panel
            'loop through and reposition the current panel and all of the panels under it
            For j = pnlIndex + 1 To talbePanels.Count - 1
                tmpPanel = New Panel
                ' Each panel starts where the previous one ends. For example, a previous panel at
                ' Top 40 with Height 30 places this one at Top 70. Panels above the named one keep
                ' their positions.
                talbePanels(j).Top = talbePanels(j - 1).Top + talbePanels(j - 1).Height
            Next

            'handles whether or not the destination panel is in the visible range of the controls
            GlobalVariables.g_pnlMain.ScrollControlIntoView(pnl)

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.RepositionControls", ex.Message, True)
            Throw ex
        End Try
    End Sub


    'This method is used to get the list of Display Fields and pass into LoadDisplayField
    'to generate control in the main form panel.
    Private Sub CreateSectionPanel(dtDisplay As DataTable)
        ' Works in two passes. The first pass creates every section panel and its heading. The
        ' second pass loads each section's fields and sets the panel's height, because the field
        ' count is known only after loading.
        Dim lookupHandler As LookupsHandler = New LookupsHandler()
        Dim i As Integer
        Dim iTop As Integer = 1
        Dim sizeHeading As Integer = 2
        Dim iStart As Integer = 5
        Dim heading As Font = New Font(My.Resources.FontName, 9, FontStyle.Bold, GraphicsUnit.Point)
        Dim shortNameSSDI2018Forward As String = "SSDI - SITE SPECIFIC DATA ITEMS, 2018 AND FORWARD"
        Dim abbrNameSSDI2018Forward As String = "SSDI - 2018 FORWARD"

        Dim iFieldCount As Integer = 1
        Dim intSectionCounter As Integer
        Dim tmpSection As DataRow
        Dim tmpPanel As Panel
        Dim lbFieldName As Label
        Try
            For Each tmpSection In dtDisplay.Rows
                tmpPanel = New Panel()
                tmpPanel.Top = iTop
                tmpPanel.Name = tmpSection("sectionname")
                tmpPanel.Width = GlobalVariables.g_pnlMain.Width - 5
                tmpPanel.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right

                lbFieldName = New Label()
                lbFieldName.Tag = tmpSection("SectionID")
                lbFieldName.Top = sizeHeading
                lbFieldName.Left = iStart
                lbFieldName.Height = 25
                lbFieldName.Width = GlobalVariables.g_pnlMain.Width
                lbFieldName.Text = " - " + tmpSection("sectionname")
                ' The label name has spaces removed, while the panel keeps the raw section name,
                ' which is what RepositionControls and the Find calls below search for.
                lbFieldName.Name = tmpSection("sectionname").ToString.Replace(" ", String.Empty)
                lbFieldName.Font = heading
                lbFieldName.ForeColor = Color.White
                lbFieldName.BackColor = Color.MidnightBlue
                lbFieldName.AutoSize = False
                lbFieldName.BorderStyle = BorderStyle.None
                lbFieldName.TabStop = False
                lbFieldName.TabIndex = i
                AddHandler lbFieldName.Click, AddressOf SectionHeader_Click

                tmpPanel.Controls.Add(lbFieldName)
                GlobalVariables.g_pnlMain.Controls.Add(tmpPanel)
                i += 1

                tmpPanel.Controls.Add(lbFieldName)

                ' These three section names are matched without regard to case. Their panels are
                ' still created and sized, but they are hidden.
                If tmpSection("sectionname").ToString.ToUpper = "HIDDEN" Or tmpSection("sectionname").ToString.ToUpper = "SYSTEM FIELDS" Or tmpSection("sectionname").ToString.ToUpper = "TEXT FIELDS" Then
                    tmpPanel.Visible = False
                End If


                GlobalVariables.g_pnlMain.Controls.Add(tmpPanel)
            Next tmpSection

            intSectionCounter = 0

            ' Part 2 added within this 2018 staging library 
            enable2018StagingLibrary = TNM9_Method.ShowTNM9Library(GlobalVariables.g_lDisplayID)

            Dim dr As DataRow
            Dim pnl As Panel
            For Each dr In dtDisplay.Rows

                pnl = New Panel()

                ' SSDI 2018-forward sections under either name skip field loading here and count
                ' as one field, giving a height of 68.
                If dr("sectionname").ToString.Trim = shortNameSSDI2018Forward Or dr("sectionname").ToString.Trim = abbrNameSSDI2018Forward Then
                    iFieldCount = 1
                Else
                    ' The display fields are reloaded for each section and filtered by section
                    ' name. Single quotes are doubled so that a name containing an apostrophe does
                    ' not break the filter expression. The return value is the field count used
                    ' for sizing.
                    iFieldCount = LoadDisplayField(GlobalVariables.objDisplayHandler.LoadDisplayFields(GlobalVariables.objDisplayHandler.GetDisplayName(GlobalVariables.g_lDisplayID), GlobalVariables.g_lDisplayType, NAACCRDictionary.ControlTableName).Select("sectionName='" & dr("sectionname").ToString.Replace("'", "''") & "'"), dr("sectionname").ToString, enable2018StagingLibrary)
                End If


                Debug.WriteLine("")
                Debug.WriteLine("Field Count " & iFieldCount & " Section Name: " & dr("sectionname"))
                intSectionCounter += 1

                If GlobalVariables.g_pnlMain.Controls.Find(dr("sectionname"), True).Length > 0 Then
                    pnl = GlobalVariables.g_pnlMain.Controls.Find(dr("sectionname"), True)(0)

                    If dr("sectionname").trim = shortNameSSDI2018Forward Or dr("sectionname").trim = abbrNameSSDI2018Forward Then
                        ' Every panel is 28 pixels per field plus 40, so 6 fields gives 208. The
                        ' value is also stored in Tag so that SectionHeader_Click can restore it
                        ' after a collapse.
                        pnl.Tag = iFieldCount * 28 + 40
                        pnl.Height = iFieldCount * 28 + 40
                    Else
                        pnl.Tag = iFieldCount * 28 + 40
                        pnl.Height = iFieldCount * 28 + 40
                    End If

                End If

            Next dr

        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.CreateAbstractFields", ex.Message, True)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' The item number is placed unquoted into a DataTable filter, so it is compared as a number.
    ''' The method returns true when at least one derived-field row matches. An empty or non-numeric
    ''' value makes the expression invalid, and that error is logged and rethrown.
    ''' </summary>
    Public Function IsDerivedField(naaccrItemNumber As String) As Boolean
        Try
            If (GlobalVariables.dtDerivedField.Select("DerivedFields =" & naaccrItemNumber).Length > 0) Then
                Return True
            End If

            Return False
        Catch ex As Exception
            Logger.Log.Write("AbstractPlus\Abstract.IsDerivedField", ex.Message, True)
            Throw ex
        End Try
    End Function


#End Region

End Module
