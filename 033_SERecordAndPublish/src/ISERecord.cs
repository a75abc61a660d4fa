/*
 * Declares the COM-visible, IUnknown-based contract for screen, window and region recording, audio
 * device and codec enumeration, and on-screen border drawing. Int-returning members report a
 * status code, while lists come back through ref object arrays and current selections as VARIANTs.
 */
using System;
using System.Runtime.InteropServices;

namespace SERecordAndPublish
{
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    [Guid("D27F473A-CEC6-4788-8EF8-04EF5CFEBD44")]
    [ComVisible(true)]
    public interface ISERecord
    {
        int SetRecordingParameters(int resolution, String codec);
        int StartRecording(String videoFileName);
        int StartRecordingWindow(String videoFileName, String captureWindowName, int nOutWidth, int nOutHeight, String strVideoCodecName, String strAudioInput);
        /// <summary>
        /// Unlike DrawBorder, this takes left, top, right and a separate nHeight rather than a
        /// bottom coordinate.
        /// </summary>
        int StartRecordingRegion(String videoFileName, int left, int top, int right, int nOutWidth, int nOutHeight, int nHeight, String strVideoCodecName, String strAudioInput);
        int StopRecording();
        int Pause();
        int Resume();
        int GetFileSize(String strTag, ref object[] size);
        int GetRecordArea(ref object[] size);
        int GetAudioDevices(ref object[] AudioIns, [MarshalAs(UnmanagedType.Struct)] ref object CurrentAudioDevice);
        int GetVideoCodecs(ref object[] VideoCodecs, [MarshalAs(UnmanagedType.Struct)] ref object CurrentVideoCodec);
        int CleanUp();
        void ClearBorderIfDrawn();
        void DrawBorder(int left, int top, int right, int bottom);
        void EnableLogging(String strLogFileDir);
        void InitSECOMComponent(String configFolder);
    }
}
