// Stand-in: the host's command and mouse automation that 002's graphics picker (SolidEdgePicker,
// MousePickerManager, used by the assembly and player pages) calls: a command created by the
// application, its mouse with the locate settings, the two event sinks, and the constants the picker
// names; implemented by stubs/SolidEdgeHost/More.Picker.cs.
#pragma warning disable CS1591
namespace SolidEdge.Framework.Interop
{
    public partial interface Application
    {
        /// <summary>A new command of the add-in (see Commands); it runs once Start is called.</summary>
        object CreateCommand(int CmdFlag);
    }

    /// <summary>The flags an add-in's command is created with.</summary>
    public static class Commands
    {
        public const int seCmdUser1 = 1;
    }

    /// <summary>Virtual key codes a command's key events carry.</summary>
    public static class VBK
    {
        public const short VK_ESCAPE = 27;
    }

    public enum SEReactionConstants { seTerminate = 0, seContinue = 1, seSuspend = 2 }

    public enum SEWindowLocateTypeConstants { seWindowLocateTypeAll = 0, seWindowLocateTypeOnlyGraphics = 1 }

    public enum SEDynamicsModeConstants { seDynamicsModeOff = 0, seDynamicsModeColor = 1, seDynamicsModeTransparency = 2 }

    public enum SELocateMode { seLocateSimple = 0, seLocateQuickPick = 1, seLocateCursorPosition = 2 }

    public enum SEDataObjectTypes { seDataObjectTypeAll = 0, seDataObjectTypePoint = 1, seDataObjectTypeEdge = 2, seDataObjectTypeFace = 3, seDataObjectTypeProxyEdge = 4, seDataObjectTypeRefPlane = 5, seDataObjectTypePart = 6 }

    /// <summary>A running command of an add-in; its events go to ISECommandEvents sinks.</summary>
    public interface ISECommand
    {
        object Mouse { get; }
        SEReactionConstants OnEditOwnerChange { get; set; }
        SEReactionConstants OnEnvironmentChange { get; set; }
        /// <summary>Setting it ends the command (its sinks get Terminate).</summary>
        bool Done { get; set; }
        void Start();
    }

    /// <summary>The mouse of a command: what it locates and how; its events go to ISEMouseEvents sinks.</summary>
    public interface ISEMouseEx3
    {
        bool EnabledMove { get; set; }
        int WindowTypes { get; set; }
        int DynamicsMode { get; set; }
        int LocateMode { get; set; }
        bool PathfinderLocate { get; set; }
        bool InterDocumentLocate { get; set; }
        void ClearLocateFilter();
        void AddToLocateFilter(int Filter);
    }

    public interface ISEMouseEvents
    {
        void MouseDown(short sButton, short sShift, double dX, double dY, double dZ, object pWindowDispatch, int lKeyPointType, object pGraphicDispatch);
        void MouseUp(short sButton, short sShift, double dX, double dY, double dZ, object pWindowDispatch, int lKeyPointType, object pGraphicDispatch);
        void MouseMove(short sButton, short sShift, double dX, double dY, double dZ, object pWindowDispatch, int lKeyPointType, object pGraphicDispatch);
        void MouseClick(short sButton, short sShift, double dX, double dY, double dZ, object pWindowDispatch, int lKeyPointType, object pGraphicDispatch);
        void MouseDblClick(short sButton, short sShift, double dX, double dY, double dZ, object pWindowDispatch, int lKeyPointType, object pGraphicDispatch);
        void MouseDrag(short sButton, short sShift, double dX, double dY, double dZ, object pWindowDispatch, short DragState, int lKeyPointType, object pGraphicDispatch);
    }

    public interface ISECommandEvents
    {
        void Activate();
        void Deactivate();
        void Terminate();
        void Idle(int lCount, out bool pbMore);
        void KeyDown(ref short KeyCode, short Shift);
        void KeyPress(ref short KeyAscii);
        void KeyUp(ref short KeyCode, short Shift);
    }
}
