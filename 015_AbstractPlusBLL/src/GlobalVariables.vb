' Works out the per-user AbstractPlus folder paths under My Documents, with Logs holding System
' and Reviewable subfolders; only the paths are built here, no folders.
Option Explicit On
Option Infer On

Imports System.IO

Module GlobalVariables

    Public g_MyDoc = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
    Public g_MyDocAbstractPlus As String = Path.Combine(CStr(g_MyDoc), "AbstractPlus")
    Public g_MyDocDataRootLogFolder As String = Path.Combine(g_MyDocAbstractPlus, "Logs")
    Public g_MyDocSystemLogFolder As String = Path.Combine(g_MyDocDataRootLogFolder, "System")
    Public g_MyDocReviewableLogFolder As String = Path.Combine(g_MyDocDataRootLogFolder, "Reviewable")
End Module
