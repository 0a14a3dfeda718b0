' Sets up the Stimulsoft report designer's shared configuration. It first sets a few global
' designer options: the code tab and the HTML preview are hidden, and the template folder is
' placed under the application's report path. It then takes the main menu, each toolbar and each
' context-tool service in turn and sets which of their commands appear. Each service is fetched
' and checked for Nothing before use, so a service that is not registered is skipped instead of
' raising an error. StiOptions and the service objects are shared, not per instance, so the
' settings apply to every designer opened afterwards in the process.
Imports AbstractPlus.Entities
Imports Stimulsoft
Imports Stimulsoft.Report
Imports Stimulsoft.Report.Design
Imports Stimulsoft.Report.Design.Toolbars
Imports Stimulsoft.Report.Design.ContextTools

Public Class ReportDesigner

    ''' <summary>
    ''' Created with each ReportDesigner instance; only its ReportPath is read, to build the
    ''' templates folder.
    ''' </summary>
    Dim objApp As New ApplicationSetting


    ''' <summary>
    ''' Works only by side effect on shared Stimulsoft state and returns nothing. Every value
    ''' assigned is a constant except the template path, so calling it again reassigns the same
    ''' settings.
    ''' </summary>
    Sub LoadDesignerProperties()

        ' Hiding the code tab leaves users with the visual page editor only.
        StiOptions.Designer.CodeTabVisible = False
        ' Plain string concatenation with no separator handling: a ReportPath of "C:\Reports"
        ' gives "C:\Reports\Templates\", while "C:\Reports\" would give a doubled backslash.
        StiOptions.Designer.DefaultTemplatesPath = objApp.ReportPath + "\Templates\"
        StiOptions.Designer.HtmlPreviewReportVisible = False


        'Change main menu visibility
        Dim service As StiMainMenuService = DirectCast(StiConfig.Services.GetService(GetType(StiMainMenuService)), StiMainMenuService)

        ' The menu service comes from the generic service registry by type. DirectCast passes a
        ' Nothing result through unchanged, so when no menu service is registered the whole menu
        ' block is skipped.
        If (service IsNot Nothing) Then
            service.ShowFile = True

            ' New report is off here and in the standard toolbar, so neither place offers it,
            ' while new pages and forms stay available.
            service.ShowFileReportNew = False
            service.ShowFilePageNew = True
            service.ShowFileFormNew = True
            service.ShowFileReportOpen = True
            service.ShowFilePageOpen = True
            service.ShowFileReportSave = True
            service.ShowFileReportSaveAs = True
            service.ShowFilePageSaveAs = True
            service.ShowFilePageDelete = True
            service.ShowFileReportPreview = True
            service.ShowFilePageSetup = True
            service.ShowFileReportSetup = True
            service.ShowFileRecentFiles = True
            service.ShowFileExit = True

            service.ShowEdit = True

            service.ShowEditUndo = True
            service.ShowEditRedo = True
            service.ShowEditCut = True
            service.ShowEditCopy = True
            service.ShowEditPaste = True
            service.ShowEditDelete = True
            service.ShowEditSelectAll = True
            service.ShowEditClearContents = True

            service.ShowView = True

            service.ShowViewNormal = True
            service.ShowViewPageBreakPreview = True
            service.ShowViewShowGrid = True
            service.ShowViewAlignToGrid = True
            service.ShowViewShowHeaders = True
            service.ShowViewShowRulers = True
            service.ShowViewShowOrder = True
            service.ShowViewToolbars = True
            service.ShowViewPanels = True

            service.ShowTools = True

            ' The services configurator and the options dialog are hidden from the menu; the tools
            ' toolbar hides its configurator button too, so that screen is reachable from neither.
            service.ShowToolsServicesConfigurator = False
            service.ShowToolsDataStore = True
            service.ShowToolsPagesManager = True
            service.ShowToolsOptions = False

            service.ShowHelp = True

            service.ShowHelpAboutProgramm = True
        End If


        'Change standard toolbar visibility
        Dim standardToolbarService As StiStandardToolbarService = StiStandardToolbarService.GetService()

        ' Each toolbar follows the same pattern: its static GetService returns the instance or
        ' Nothing, ServiceEnabled turns the toolbar on, and the Show flags choose its buttons.
        If (standardToolbarService IsNot Nothing) Then
            standardToolbarService.ServiceEnabled = True

            ' Matches ShowFileReportNew above, keeping the menu and the toolbar consistent.
            standardToolbarService.ShowReportNew = False
            standardToolbarService.ShowReportOpen = True
            standardToolbarService.ShowReportSave = True
            standardToolbarService.ShowReportPreview = True
            standardToolbarService.ShowPageNew = True
            standardToolbarService.ShowFormNew = True
            standardToolbarService.ShowPageDelete = True
            standardToolbarService.ShowPageSetup = True

            standardToolbarService.ShowUndo = True
            standardToolbarService.ShowRedo = True
            standardToolbarService.ShowCut = True
            standardToolbarService.ShowCopy = True
            standardToolbarService.ShowPaste = True
            standardToolbarService.ShowDelete = True
            standardToolbarService.ShowSelectAll = True

            standardToolbarService.ShowShowGrid = True
            standardToolbarService.ShowAlignToGrid = True
            standardToolbarService.ShowShowHeaders = True
            standardToolbarService.ShowShowRulers = True
            standardToolbarService.ShowShowOrder = True

            standardToolbarService.ShowZoom = True
            standardToolbarService.ShowClose = True
        End If


        'Change layout toolbar visibility
        Dim layoutToolbarService As StiLayoutToolbarService = StiLayoutToolbarService.GetService()

        ' The layout toolbar gets every button on, including grid alignment, sizing, spacing,
        ' z-order, link and lock.
        If (layoutToolbarService IsNot Nothing) Then
            layoutToolbarService.ServiceEnabled = True

            layoutToolbarService.ShowAlignToGrid = True

            layoutToolbarService.ShowAlignLeft = True
            layoutToolbarService.ShowAlignCenter = True
            layoutToolbarService.ShowAlignRight = True
            layoutToolbarService.ShowAlignTop = True
            layoutToolbarService.ShowAlignMiddle = True
            layoutToolbarService.ShowAlignBottom = True

            layoutToolbarService.ShowMakeSameSize = True
            layoutToolbarService.ShowMakeSameWidth = True
            layoutToolbarService.ShowMakeSameHeight = True
            layoutToolbarService.ShowMakeHorizontalSpacingEqual = True
            layoutToolbarService.ShowMakeVerticalSpacingEqual = True

            layoutToolbarService.ShowCenterHorizontally = True
            layoutToolbarService.ShowCenterVertically = True

            layoutToolbarService.ShowBringToFront = True
            layoutToolbarService.ShowSendToBack = True
            layoutToolbarService.ShowMoveForward = True
            layoutToolbarService.ShowMoveBackward = True

            layoutToolbarService.ShowLink = True
            layoutToolbarService.ShowLock = True
        End If


        'Change formatting toolbar visibility
        Dim formattingToolbarService As StiFormattingToolbarService = StiFormattingToolbarService.GetService()

        ' The formatting toolbar exposes every font, alignment, rotation and conditions control.
        If (formattingToolbarService IsNot Nothing) Then
            formattingToolbarService.ServiceEnabled = True

            formattingToolbarService.ShowFont = True
            formattingToolbarService.ShowFontSize = True
            formattingToolbarService.ShowTextBrush = True
            formattingToolbarService.ShowBold = True
            formattingToolbarService.ShowItalic = True
            formattingToolbarService.ShowUnderline = True

            formattingToolbarService.ShowAlignLeft = True
            formattingToolbarService.ShowAlignCenter = True
            formattingToolbarService.ShowAlignRight = True
            formattingToolbarService.ShowAlignWidth = True
            formattingToolbarService.ShowAlignTop = True
            formattingToolbarService.ShowAlignMiddle = True
            formattingToolbarService.ShowAlignBottom = True

            formattingToolbarService.ShowRotateText = True

            formattingToolbarService.ShowConditions = True
        End If

        'Change borders toolbar visibility
        Dim bordersToolbarService As StiBordersToolbarService = StiBordersToolbarService.GetService()

        ' The borders toolbar shows all side, shadow, fill, color and style buttons.
        If (bordersToolbarService IsNot Nothing) Then
            bordersToolbarService.ServiceEnabled = True

            bordersToolbarService.ShowBorderAll = True
            bordersToolbarService.ShowBorderNone = True
            bordersToolbarService.ShowBorderTop = True
            bordersToolbarService.ShowBorderLeft = True
            bordersToolbarService.ShowBorderBottom = True
            bordersToolbarService.ShowBorderRight = True
            bordersToolbarService.ShowBorderShadow = True

            bordersToolbarService.ShowFillBrush = True
            bordersToolbarService.ShowBorderColor = True
            bordersToolbarService.ShowBorderStyle = True
        End If

        'Change Dock-style toolbar visibility
        Dim dockStyleToolbarService As StiDockStyleToolbarService = StiDockStyleToolbarService.GetService()

        ' All six dock-style choices are shown, so components can be docked to any edge, filled or
        ' left undocked.
        If (dockStyleToolbarService IsNot Nothing) Then
            dockStyleToolbarService.ServiceEnabled = True

            dockStyleToolbarService.ShowDockStyleFill = True
            dockStyleToolbarService.ShowDockStyleNone = True
            dockStyleToolbarService.ShowDockStyleTop = True
            dockStyleToolbarService.ShowDockStyleLeft = True
            dockStyleToolbarService.ShowDockStyleBottom = True
            dockStyleToolbarService.ShowDockStyleRight = True
        End If

        'Change style toolbar visibility
        Dim stylesToolbarService As StiStyleToolbarService = StiStyleToolbarService.GetService()

        ' Both the style designer and the style list are shown.
        If (stylesToolbarService IsNot Nothing) Then
            stylesToolbarService.ServiceEnabled = True

            stylesToolbarService.ShowStyleDesigner = True
            stylesToolbarService.ShowStyles = True
        End If


        'Change tools toolbar visibility
        Dim toolsToolbarService As StiToolsToolbarService = StiToolsToolbarService.GetService()

        If (toolsToolbarService IsNot Nothing) Then
            toolsToolbarService.ServiceEnabled = True

            ' The configurator is hidden here as well as in the menu, while modifiers, pages
            ' manager and data store stay visible.
            toolsToolbarService.ShowConfigurator = False
            toolsToolbarService.ShowModifiers = True
            toolsToolbarService.ShowPagesManager = True
            toolsToolbarService.ShowDataStore = True
        End If


        'Change TextFormat toolbar visibility
        Dim textFormatToolbarService As StiTextFormatToolbarService = StiTextFormatToolbarService.GetService()

        ' Only enabled; no button flags are set, so its buttons keep whatever defaults the library
        ' gives them.
        If (textFormatToolbarService IsNot Nothing) Then
            textFormatToolbarService.ServiceEnabled = True
        End If

        'Change Toolbox toolbar visibility
        Dim ToolboxToolbarService As StiToolboxToolbarService = StiToolboxToolbarService.GetService()

        ' Also only enabled, with its contents left at their library defaults.
        If (ToolboxToolbarService IsNot Nothing) Then
            ToolboxToolbarService.ServiceEnabled = True
        End If

        'Change ContexTools
        Dim componentCTService As StiDesignComponentCTService = StiDesignComponentCTService.GetService()
        ' The cast reads the same object through the StiCTService type, which is where
        ' ServiceEnabled is set below. DirectCast of Nothing yields Nothing, so doing the cast
        ' before the check cannot throw.
        Dim cTService As StiCTService = DirectCast(componentCTService, StiCTService)

        ' The check tests componentCTService, but that is the same reference as cTService, so the
        ' enable line only runs on a real object.
        If (componentCTService IsNot Nothing) Then
            cTService.ServiceEnabled = True
        End If

        ' The context tools that follow each use the same fetch, check and enable steps, for
        ' ordering, alignment, cut, copy, paste, delete and select all.
        Dim orderCTService As StiOrderCTService = StiOrderCTService.GetService()

        If (orderCTService IsNot Nothing) Then
            orderCTService.ServiceEnabled = True
        End If

        Dim alignCTService As StiAlignCTService = StiAlignCTService.GetService()

        If (alignCTService IsNot Nothing) Then
            alignCTService.ServiceEnabled = True
        End If

        ' Cut, copy, paste and delete are enabled here as context tools, alongside the matching
        ' toolbar and Edit menu commands set above.
        Dim cutCTService As StiObjectCutCTService = StiObjectCutCTService.GetService()

        If (cutCTService IsNot Nothing) Then
            cutCTService.ServiceEnabled = True
        End If

        Dim copyCTService As StiObjectCopyCTService = StiObjectCopyCTService.GetService()

        If (copyCTService IsNot Nothing) Then
            copyCTService.ServiceEnabled = True
        End If

        Dim pasteCTService As StiObjectPasteCTService = StiObjectPasteCTService.GetService()

        If (pasteCTService IsNot Nothing) Then
            pasteCTService.ServiceEnabled = True
        End If

        Dim deleteCTService As StiObjectDeleteCTService = StiObjectDeleteCTService.GetService()

        If (deleteCTService IsNot Nothing) Then
            deleteCTService.ServiceEnabled = True
        End If

        ' Select all is the last context tool enabled; nothing else runs after it, so any new
        ' service setting must be added inside this method.
        Dim selectAllCTService As StiObjectSelectAllCTService = StiObjectSelectAllCTService.GetService()

        If (selectAllCTService IsNot Nothing) Then
            selectAllCTService.ServiceEnabled = True
        End If

    End Sub
End Class
