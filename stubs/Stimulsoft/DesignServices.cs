// Stand-in for the Stimulsoft report designer's services (Stimulsoft.Report.Design): the
// menu, toolbar and context-tool switches that LorraNo.Report.ReportDesigner sets. Each service
// is one shared instance; the stand-in designer window reads nothing from them.
using System;
using System.Collections.Generic;

namespace Stimulsoft.Report.Design
{
    public abstract class StiService
    {
        public bool ServiceEnabled { get; set; } = true;
    }

    public class StiServiceContainer
    {
        readonly Dictionary<Type, StiService> services = new Dictionary<Type, StiService>();

        public object GetService(Type type)
        {
            lock (services)
            {
                StiService s;
                if (!services.TryGetValue(type, out s) && typeof(StiService).IsAssignableFrom(type) && !type.IsAbstract)
                    services[type] = s = (StiService)Activator.CreateInstance(type);
                return s;
            }
        }
    }

    public class StiMainMenuService : StiService
    {
        public bool ShowEdit { get; set; } = true;
        public bool ShowEditClearContents { get; set; } = true;
        public bool ShowEditCopy { get; set; } = true;
        public bool ShowEditCut { get; set; } = true;
        public bool ShowEditDelete { get; set; } = true;
        public bool ShowEditPaste { get; set; } = true;
        public bool ShowEditRedo { get; set; } = true;
        public bool ShowEditSelectAll { get; set; } = true;
        public bool ShowEditUndo { get; set; } = true;
        public bool ShowFile { get; set; } = true;
        public bool ShowFileExit { get; set; } = true;
        public bool ShowFileFormNew { get; set; } = true;
        public bool ShowFilePageDelete { get; set; } = true;
        public bool ShowFilePageNew { get; set; } = true;
        public bool ShowFilePageOpen { get; set; } = true;
        public bool ShowFilePageSaveAs { get; set; } = true;
        public bool ShowFilePageSetup { get; set; } = true;
        public bool ShowFileRecentFiles { get; set; } = true;
        public bool ShowFileReportNew { get; set; } = true;
        public bool ShowFileReportOpen { get; set; } = true;
        public bool ShowFileReportPreview { get; set; } = true;
        public bool ShowFileReportSave { get; set; } = true;
        public bool ShowFileReportSaveAs { get; set; } = true;
        public bool ShowFileReportSetup { get; set; } = true;
        public bool ShowHelp { get; set; } = true;
        public bool ShowHelpAboutProgramm { get; set; } = true;
        public bool ShowTools { get; set; } = true;
        public bool ShowToolsDataStore { get; set; } = true;
        public bool ShowToolsOptions { get; set; } = true;
        public bool ShowToolsPagesManager { get; set; } = true;
        public bool ShowToolsServicesConfigurator { get; set; } = true;
        public bool ShowView { get; set; } = true;
        public bool ShowViewAlignToGrid { get; set; } = true;
        public bool ShowViewNormal { get; set; } = true;
        public bool ShowViewPageBreakPreview { get; set; } = true;
        public bool ShowViewPanels { get; set; } = true;
        public bool ShowViewShowGrid { get; set; } = true;
        public bool ShowViewShowHeaders { get; set; } = true;
        public bool ShowViewShowOrder { get; set; } = true;
        public bool ShowViewShowRulers { get; set; } = true;
        public bool ShowViewToolbars { get; set; } = true;
    }

}

namespace Stimulsoft.Report.Design.Toolbars
{

    public class StiStandardToolbarService : Stimulsoft.Report.Design.StiService
    {
        public static StiStandardToolbarService GetService() { return (StiStandardToolbarService)StiConfig.Services.GetService(typeof(StiStandardToolbarService)); }
        public bool ShowAlignToGrid { get; set; } = true;
        public bool ShowClose { get; set; } = true;
        public bool ShowCopy { get; set; } = true;
        public bool ShowCut { get; set; } = true;
        public bool ShowDelete { get; set; } = true;
        public bool ShowFormNew { get; set; } = true;
        public bool ShowPageDelete { get; set; } = true;
        public bool ShowPageNew { get; set; } = true;
        public bool ShowPageSetup { get; set; } = true;
        public bool ShowPaste { get; set; } = true;
        public bool ShowRedo { get; set; } = true;
        public bool ShowReportNew { get; set; } = true;
        public bool ShowReportOpen { get; set; } = true;
        public bool ShowReportPreview { get; set; } = true;
        public bool ShowReportSave { get; set; } = true;
        public bool ShowSelectAll { get; set; } = true;
        public bool ShowShowGrid { get; set; } = true;
        public bool ShowShowHeaders { get; set; } = true;
        public bool ShowShowOrder { get; set; } = true;
        public bool ShowShowRulers { get; set; } = true;
        public bool ShowUndo { get; set; } = true;
        public bool ShowZoom { get; set; } = true;
    }

    public class StiLayoutToolbarService : Stimulsoft.Report.Design.StiService
    {
        public static StiLayoutToolbarService GetService() { return (StiLayoutToolbarService)StiConfig.Services.GetService(typeof(StiLayoutToolbarService)); }
        public bool ShowAlignBottom { get; set; } = true;
        public bool ShowAlignCenter { get; set; } = true;
        public bool ShowAlignLeft { get; set; } = true;
        public bool ShowAlignMiddle { get; set; } = true;
        public bool ShowAlignRight { get; set; } = true;
        public bool ShowAlignToGrid { get; set; } = true;
        public bool ShowAlignTop { get; set; } = true;
        public bool ShowBringToFront { get; set; } = true;
        public bool ShowCenterHorizontally { get; set; } = true;
        public bool ShowCenterVertically { get; set; } = true;
        public bool ShowLink { get; set; } = true;
        public bool ShowLock { get; set; } = true;
        public bool ShowMakeHorizontalSpacingEqual { get; set; } = true;
        public bool ShowMakeSameHeight { get; set; } = true;
        public bool ShowMakeSameSize { get; set; } = true;
        public bool ShowMakeSameWidth { get; set; } = true;
        public bool ShowMakeVerticalSpacingEqual { get; set; } = true;
        public bool ShowMoveBackward { get; set; } = true;
        public bool ShowMoveForward { get; set; } = true;
        public bool ShowSendToBack { get; set; } = true;
    }

    public class StiFormattingToolbarService : Stimulsoft.Report.Design.StiService
    {
        public static StiFormattingToolbarService GetService() { return (StiFormattingToolbarService)StiConfig.Services.GetService(typeof(StiFormattingToolbarService)); }
        public bool ShowAlignBottom { get; set; } = true;
        public bool ShowAlignCenter { get; set; } = true;
        public bool ShowAlignLeft { get; set; } = true;
        public bool ShowAlignMiddle { get; set; } = true;
        public bool ShowAlignRight { get; set; } = true;
        public bool ShowAlignTop { get; set; } = true;
        public bool ShowAlignWidth { get; set; } = true;
        public bool ShowBold { get; set; } = true;
        public bool ShowConditions { get; set; } = true;
        public bool ShowFont { get; set; } = true;
        public bool ShowFontSize { get; set; } = true;
        public bool ShowItalic { get; set; } = true;
        public bool ShowRotateText { get; set; } = true;
        public bool ShowTextBrush { get; set; } = true;
        public bool ShowUnderline { get; set; } = true;
    }

    public class StiBordersToolbarService : Stimulsoft.Report.Design.StiService
    {
        public static StiBordersToolbarService GetService() { return (StiBordersToolbarService)StiConfig.Services.GetService(typeof(StiBordersToolbarService)); }
        public bool ShowBorderAll { get; set; } = true;
        public bool ShowBorderBottom { get; set; } = true;
        public bool ShowBorderColor { get; set; } = true;
        public bool ShowBorderLeft { get; set; } = true;
        public bool ShowBorderNone { get; set; } = true;
        public bool ShowBorderRight { get; set; } = true;
        public bool ShowBorderShadow { get; set; } = true;
        public bool ShowBorderStyle { get; set; } = true;
        public bool ShowBorderTop { get; set; } = true;
        public bool ShowFillBrush { get; set; } = true;
    }

    public class StiDockStyleToolbarService : Stimulsoft.Report.Design.StiService
    {
        public static StiDockStyleToolbarService GetService() { return (StiDockStyleToolbarService)StiConfig.Services.GetService(typeof(StiDockStyleToolbarService)); }
        public bool ShowDockStyleBottom { get; set; } = true;
        public bool ShowDockStyleFill { get; set; } = true;
        public bool ShowDockStyleLeft { get; set; } = true;
        public bool ShowDockStyleNone { get; set; } = true;
        public bool ShowDockStyleRight { get; set; } = true;
        public bool ShowDockStyleTop { get; set; } = true;
    }

    public class StiStyleToolbarService : Stimulsoft.Report.Design.StiService
    {
        public static StiStyleToolbarService GetService() { return (StiStyleToolbarService)StiConfig.Services.GetService(typeof(StiStyleToolbarService)); }
        public bool ShowStyleDesigner { get; set; } = true;
        public bool ShowStyles { get; set; } = true;
    }

    public class StiToolsToolbarService : Stimulsoft.Report.Design.StiService
    {
        public static StiToolsToolbarService GetService() { return (StiToolsToolbarService)StiConfig.Services.GetService(typeof(StiToolsToolbarService)); }
        public bool ShowConfigurator { get; set; } = true;
        public bool ShowDataStore { get; set; } = true;
        public bool ShowModifiers { get; set; } = true;
        public bool ShowPagesManager { get; set; } = true;
    }

    public class StiTextFormatToolbarService : Stimulsoft.Report.Design.StiService
    {
        public static StiTextFormatToolbarService GetService() { return (StiTextFormatToolbarService)StiConfig.Services.GetService(typeof(StiTextFormatToolbarService)); }
    }

    public class StiToolboxToolbarService : Stimulsoft.Report.Design.StiService
    {
        public static StiToolboxToolbarService GetService() { return (StiToolboxToolbarService)StiConfig.Services.GetService(typeof(StiToolboxToolbarService)); }
    }

}

namespace Stimulsoft.Report.Design.ContextTools
{
    public class StiCTService : Stimulsoft.Report.Design.StiService { }


    public class StiDesignComponentCTService : StiCTService
    {
        public static StiDesignComponentCTService GetService() { return (StiDesignComponentCTService)StiConfig.Services.GetService(typeof(StiDesignComponentCTService)); }
    }

    public class StiOrderCTService : StiCTService
    {
        public static StiOrderCTService GetService() { return (StiOrderCTService)StiConfig.Services.GetService(typeof(StiOrderCTService)); }
    }

    public class StiAlignCTService : StiCTService
    {
        public static StiAlignCTService GetService() { return (StiAlignCTService)StiConfig.Services.GetService(typeof(StiAlignCTService)); }
    }

    public class StiObjectCutCTService : StiCTService
    {
        public static StiObjectCutCTService GetService() { return (StiObjectCutCTService)StiConfig.Services.GetService(typeof(StiObjectCutCTService)); }
    }

    public class StiObjectCopyCTService : StiCTService
    {
        public static StiObjectCopyCTService GetService() { return (StiObjectCopyCTService)StiConfig.Services.GetService(typeof(StiObjectCopyCTService)); }
    }

    public class StiObjectPasteCTService : StiCTService
    {
        public static StiObjectPasteCTService GetService() { return (StiObjectPasteCTService)StiConfig.Services.GetService(typeof(StiObjectPasteCTService)); }
    }

    public class StiObjectDeleteCTService : StiCTService
    {
        public static StiObjectDeleteCTService GetService() { return (StiObjectDeleteCTService)StiConfig.Services.GetService(typeof(StiObjectDeleteCTService)); }
    }

    public class StiObjectSelectAllCTService : StiCTService
    {
        public static StiObjectSelectAllCTService GetService() { return (StiObjectSelectAllCTService)StiConfig.Services.GetService(typeof(StiObjectSelectAllCTService)); }
    }

}
