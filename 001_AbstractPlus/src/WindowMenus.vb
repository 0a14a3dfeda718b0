' Greys out or re-enables commands in a form's window (system) menu through user32, and for the
' close command the title-bar close box follows the menu item. Each public routine gets the form's
' system menu with GetSystemMenu, passing 0 as the revert flag so the current menu is changed
' rather than reset. It then calls EnableMenuItem with an SC_ command identifier and a grayed or
' enabled flag, and finally DrawMenuBar to repaint. The routines keep no state of their own, and
' every change lives on the form's current window handle.
Imports System.Runtime.InteropServices

Module WindowMenus

    ' MF_Constants
    Private Const MF_INSERT As Long = &H0&
    Private Const MF_CHANGE As Long = &H80&
    Private Const MF_APPEND As Long = &H100&
    Private Const MF_DELETE As Long = &H200&
    Private Const MF_REMOVE As Long = &H1000&

    ''' <summary>
    ''' Because MF_BYCOMMAND is 0, a flag passed without MF_BYPOSITION makes EnableMenuItem treat
    ''' its second argument as a command identifier, such as SC_CLOSE, rather than as a menu
    ''' position.
    ''' </summary>
    Private Const MF_BYCOMMAND As Long = &H0&
    Private Const MF_BYPOSITION As Long = &H400&

    Private Const MF_ENABLED As Long = &H0&
    Private Const MF_STRING As Long = &H0&
    Private Const MF_UNCHECKED As Long = &H0&
    Private Const MF_UNHILITE As Long = &H0&

    ''' <summary>
    ''' MF_GRAYED both disables and dims an item, while MF_ENABLED (0) clears both states; the
    ''' Enable routines below rely on passing this zero.
    ''' </summary>
    Private Const MF_GRAYED As Long = &H1&
    Private Const MF_DISABLED As Long = &H2&
    Private Const MF_BITMAP As Long = &H4&
    Private Const MF_CHECKED As Long = &H8&
    Private Const MF_POPUP As Long = &H10&
    Private Const MF_MENUBARBREAK As Long = &H20&
    Private Const MF_MENUBREAK As Long = &H40&
    Private Const MF_HILITE As Long = &H80&
    Private Const MF_OWNERDRAW As Long = &H100&
    Private Const MF_USECHECKBITMAPS As Long = &H200&
    Private Const MF_SEPARATOR As Long = &H800&
    Private Const MF_SYSMENU As Long = &H2000&
    Private Const MF_HELP As Long = &H4000&
    Private Const MF_MOUSESELECT As Long = &H8000&

    Private Const MF_END As Integer = 128 ' Obsolete -- for K3 compatibility only
    ''' <summary>
    ''' Some values repeat across the groups: MF_DEFAULT equals MF_REMOVE (&amp;H1000) and
    ''' MF_RIGHTJUSTIFY equals MF_HELP (&amp;H4000). Each value is read only in the flag set of the
    ''' call that receives it.
    ''' </summary>
    Private Const MF_DEFAULT As Long = &H1000&
    Private Const MF_RIGHTJUSTIFY As Long = &H4000&

    ' MFS_Constants
    Private Const MFS_CHECKED As Long = MF_CHECKED
    Private Const MFS_DEFAULT As Long = MF_DEFAULT
    Private Const MFS_ENABLED As Long = MF_ENABLED
    ''' <summary>
    ''' &amp;H3 is MF_GRAYED Or MF_DISABLED (1 Or 2), so the MFS_ state form sets both bits at once
    ''' and MFS_DISABLED is the same value.
    ''' </summary>
    Private Const MFS_GRAYED As Long = &H3&
    Private Const MFS_DISABLED As Long = MFS_GRAYED
    Private Const MFS_HILITE As Long = MF_HILITE
    Private Const MFS_UNCHECKED As Long = MF_UNCHECKED
    Private Const MFS_UNHILITE As Long = MF_UNHILITE

    ' MFT_Constants
    Private Const MFT_BITMAP As Long = MF_BITMAP
    Private Const MFT_MENUBARBREAK As Long = MF_MENUBARBREAK
    Private Const MFT_MENUBREAK As Long = MF_MENUBREAK
    Private Const MFT_OWNERDRAW As Long = MF_OWNERDRAW
    Private Const MFT_RADIOCHECK As Long = &H200&
    Private Const MFT_RIGHTJUSTIFY As Long = MF_RIGHTJUSTIFY
    Private Const MFT_RIGHTORDER As Long = &H2000&
    Private Const MFT_SEPARATOR As Long = MF_SEPARATOR
    Private Const MFT_STRING As Long = MF_STRING

    ' MIIM_Constants
    Private Const MIIM_STATE As Integer = &H1
    Private Const MIIM_ID As Integer = &H2
    Private Const MIIM_SUBMENU As Integer = &H4
    Private Const MIIM_CHECKMARKS As Integer = &H8
    Private Const MIIM_TYPE As Integer = &H10
    Private Const MIIM_DATA As Integer = &H20
    ''' <summary>
    ''' The six MIIM_ mask bits OR together to &amp;H3F, which is 63.
    ''' </summary>
    Private Const MIIM_EVERYTHING As Integer = MIIM_STATE Or MIIM_ID Or MIIM_SUBMENU Or MIIM_CHECKMARKS Or MIIM_TYPE Or MIIM_DATA

    ' SC_Constants
    Private Const SC_SIZE As Long = &HF000&
    ''' <summary>
    ''' The system command identifiers step by &amp;H10 from SC_SIZE (&amp;HF000), so SC_CLOSE is
    ''' &amp;HF060 and SC_RESTORE is &amp;HF120.
    ''' </summary>
    Private Const SC_MOVE As Long = &HF010&
    Private Const SC_MINIMIZE As Long = &HF020&
    Private Const SC_MAXIMIZE As Long = &HF030&
    Private Const SC_NEXTWINDOW As Long = &HF040&
    Private Const SC_PREVWINDOW As Long = &HF050&
    Private Const SC_CLOSE As Long = &HF060&
    Private Const SC_VSCROLL As Long = &HF070&
    Private Const SC_HSCROLL As Long = &HF080&
    Private Const SC_MOUSEMENU As Long = &HF090&
    Private Const SC_KEYMENU As Long = &HF100&
    Private Const SC_ARRANGE As Long = &HF110&
    Private Const SC_RESTORE As Long = &HF120&
    Private Const SC_TASKLIST As Long = &HF130&
    Private Const SC_SCREENSAVE As Long = &HF140&
    Private Const SC_HOTKEY As Long = &HF150&

    ' Obsolete names
    Private Const SC_ICON As Long = SC_MINIMIZE
    ''' <summary>
    ''' These aliases hold the same values as the current names, so either name selects the same
    ''' command.
    ''' </summary>
    Private Const SC_ZOOM As Long = SC_MAXIMIZE

    '---------------------------------- Disable Windows Menu Items ('x','min','max','restore')
    Private Declare Function EnableMenuItem Lib "user32" ( _
        ByVal menu As Integer, _
        ByVal ideEnableItem As Integer, _
        ByVal enable As Integer) As Integer

    ''' <summary>
    ''' Passing 0 for revert returns a handle to the window's own menu, which can be changed. A
    ''' nonzero value would reset the menu to its default, undoing earlier greying.
    ''' </summary>
    Private Declare Function GetSystemMenu Lib "user32" ( _
        ByVal hwnd As Integer, _
        ByVal revert As Integer) As Integer

    ''' <summary>
    ''' Menu changes are not shown until the frame is redrawn, which is why every routine ends with
    ''' this call.
    ''' </summary>
    Private Declare Function DrawMenuBar Lib "user32" ( _
        ByVal hwnd As Integer) As Integer


    ''' <summary>
    ''' Greys six system commands and leaves SC_CLOSE as it is. Because revert is 0, each
    ''' GetSystemMenu call returns the same menu.
    ''' </summary>
    Public Sub DisableWindowsMenus_ButtonsExceptClose(ByVal form As System.Windows.Forms.Form)

        EnableMenuItem(GetSystemMenu(form.Handle.ToInt32, 0), SC_MAXIMIZE, MF_GRAYED)
        EnableMenuItem(GetSystemMenu(form.Handle.ToInt32, 0), SC_MINIMIZE, MF_GRAYED)
        EnableMenuItem(GetSystemMenu(form.Handle.ToInt32, 0), SC_MOVE, MF_GRAYED)
        EnableMenuItem(GetSystemMenu(form.Handle.ToInt32, 0), SC_SIZE, MF_GRAYED)
        EnableMenuItem(GetSystemMenu(form.Handle.ToInt32, 0), SC_RESTORE, MF_GRAYED)
        EnableMenuItem(GetSystemMenu(form.Handle.ToInt32, 0), SC_NEXTWINDOW, MF_GRAYED)

        ' One repaint after all six changes is enough, since they all apply to the same menu.
        DrawMenuBar(form.Handle.ToInt32)

    End Sub

    ''' <summary>
    ''' Greying SC_CLOSE also dims the title-bar close box and removes Close from the window menu.
    ''' EnableWindowCloseButton reverses it.
    ''' </summary>
    Public Sub DisableWindowCloseButton(ByVal form As System.Windows.Forms.Form)

        EnableMenuItem(GetSystemMenu(form.Handle.ToInt32, 0), SC_CLOSE, MF_GRAYED)
        DrawMenuBar(form.Handle.ToInt32)

    End Sub

    ''' <summary>
    ''' MF_ENABLED is 0, so this clears the grayed and disabled bits that DisableWindowCloseButton
    ''' set on SC_CLOSE.
    ''' </summary>
    Public Sub EnableWindowCloseButton(ByVal form As System.Windows.Forms.Form)
        EnableMenuItem(GetSystemMenu(form.Handle.ToInt32, 0), SC_CLOSE, MF_ENABLED)
        DrawMenuBar(form.Handle.ToInt32)
    End Sub

    ''' <summary>
    ''' The remaining routines come in pairs: a Disable sets MF_GRAYED on one SC_ command and the
    ''' matching Enable sets MF_ENABLED on the same command.
    ''' </summary>
    Public Sub DisableWindowMinimizeButton(ByVal form As System.Windows.Forms.Form)
        EnableMenuItem(GetSystemMenu(form.Handle.ToInt32, 0), SC_MINIMIZE, MF_GRAYED)
        DrawMenuBar(form.Handle.ToInt32)
    End Sub

    Public Sub EnableWindowMinimizeButton(ByVal form As System.Windows.Forms.Form)
        EnableMenuItem(GetSystemMenu(form.Handle.ToInt32, 0), SC_MINIMIZE, MF_ENABLED)
        DrawMenuBar(form.Handle.ToInt32)
    End Sub

    Public Sub DisableWindowMaximizeButton(ByVal form As System.Windows.Forms.Form)
        EnableMenuItem(GetSystemMenu(form.Handle.ToInt32, 0), SC_MAXIMIZE, MF_GRAYED)
        DrawMenuBar(form.Handle.ToInt32)
    End Sub

    Public Sub EnableWindowMaximizeButton(ByVal form As System.Windows.Forms.Form)
        EnableMenuItem(GetSystemMenu(form.Handle.ToInt32, 0), SC_MAXIMIZE, MF_ENABLED)
        DrawMenuBar(form.Handle.ToInt32)
    End Sub

    Public Sub DisableWindowRestoreButton(ByVal form As System.Windows.Forms.Form)
        EnableMenuItem(GetSystemMenu(form.Handle.ToInt32, 0), SC_RESTORE, MF_GRAYED)
        DrawMenuBar(form.Handle.ToInt32)
    End Sub

    ''' <summary>
    ''' Reading form.Handle creates the window if it does not exist yet. A handle created again
    ''' later starts with a default menu, so these changes would need to be applied again.
    ''' </summary>
    Public Sub EnableWindowRestoreButton(ByVal form As System.Windows.Forms.Form)
        EnableMenuItem(GetSystemMenu(form.Handle.ToInt32, 0), SC_RESTORE, MF_ENABLED)
        DrawMenuBar(form.Handle.ToInt32)
    End Sub

End Module
