// Stand-in for SERecordWrapper.exe, the native screen recorder that SERecordAndPublish starts
// (which can't be had here). Started as "SERecordWrapper.exe <pipeName> [logDir]", it serves the
// named pipe <pipeName>: one message a connection, a line of fields split by '|':
//   STW|file|window|w|h|codec|audio          record a window (here: the whole screen)
//   STR|file|left|top|right|bottom|w|h|codec|audio   record a screen region
//   PAUSE|  RESUME|                          pause / resume
//   STOP|                                    stop; replies the file written, or errInScreenCapture
//   GETAUDIOIN|  GETVIDEOCODECS|             reply "item|item|…|current|"
//   exit  (or exit|)                         end the program
// It does not encode video: it captures a frame of the area at the start and on each resume, and
// on STOP writes the last frame (scaled to w×h when given) as PNG into the requested file.
// Replies end where the stream ends: the pipe is closed after each reply.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.IO.Pipes;
using System.Linq;
using System.Text;

namespace SERecordWrapper
{
    internal static class Program
    {
        private static string s_logFile;
        private static string s_file;
        private static Rectangle s_area;
        private static Size s_outSize;
        private static bool s_recording;
        private static bool s_paused;
        private static Bitmap s_frame;
        private static bool s_captureFailed;

        private static int Main(string[] args)
        {
            if (args.Length < 1)
            {
                Console.Error.WriteLine("usage: SERecordWrapper.exe <pipeName> [logDir]");
                return 2;
            }
            if (args.Length > 1 && args[1].Trim().Length > 0)
            {
                string dir = args[1].Trim().TrimEnd('"');
                Directory.CreateDirectory(dir);
                s_logFile = Path.Combine(dir, "SERecordWrapper.log");
            }
            Log("started, pipe " + args[0]);
            NamedPipeServerStream pipe = NewPipe(args[0]);
            while (true)
            {
                using (NamedPipeServerStream current = pipe)
                {
                    current.WaitForConnection();
                    string message = new StreamReader(current, Encoding.UTF8).ReadLine() ?? "";
                    Log(message);
                    string[] f = message.Split('|');
                    string reply = null;
                    switch (f[0])
                    {
                        case "STW":
                            Start(f.ElementAtOrDefault(1), null, Size(f, 3, 4));
                            break;
                        case "STR":
                            Start(f.ElementAtOrDefault(1), Rectangle.FromLTRB(Int(f, 2), Int(f, 3), Int(f, 4), Int(f, 5)), Size(f, 6, 7));
                            break;
                        case "PAUSE":
                            s_paused = true;
                            break;
                        case "RESUME":
                            if (s_recording && s_paused)
                            {
                                s_paused = false;
                                Capture();
                            }
                            break;
                        case "STOP":
                            reply = Stop();
                            break;
                        case "GETAUDIOIN":
                            reply = List(AudioInputs());
                            break;
                        case "GETVIDEOCODECS":
                            reply = List(new[] { "PNG" });
                            break;
                        case "exit":
                            return 0;
                    }
                    if (reply != null)
                    {
                        byte[] bytes = Encoding.UTF8.GetBytes(reply);
                        current.Write(bytes, 0, bytes.Length);
                        current.Flush();
                        Log("replied " + reply);
                    }
                    // The next instance is made before this one closes, so that the pipe name stays
                    // served and a client that connects meanwhile waits for it.
                    pipe = NewPipe(args[0]);
                }
            }
        }

        private static NamedPipeServerStream NewPipe(string name)
        {
            return new NamedPipeServerStream(name, PipeDirection.InOut, NamedPipeServerStream.MaxAllowedServerInstances, PipeTransmissionMode.Byte);
        }

        private static void Start(string file, Rectangle? area, Size outSize)
        {
            s_file = file;
            s_area = area ?? System.Windows.Forms.Screen.PrimaryScreen.Bounds;
            s_outSize = outSize;
            s_recording = true;
            s_paused = false;
            s_captureFailed = false;
            Capture();
        }

        private static void Capture()
        {
            try
            {
                Bitmap frame = new Bitmap(Math.Max(1, s_area.Width), Math.Max(1, s_area.Height));
                using (Graphics g = Graphics.FromImage(frame))
                {
                    g.CopyFromScreen(s_area.Location, Point.Empty, s_area.Size);
                }
                s_frame?.Dispose();
                s_frame = frame;
            }
            catch (Exception ex)
            {
                s_captureFailed = true;
                Log("capture failed: " + ex.Message);
            }
        }

        private static string Stop()
        {
            if (!s_recording)
            {
                return "";
            }
            s_recording = false;
            if (!s_paused)
            {
                Capture();
            }
            if (s_captureFailed || s_frame == null || string.IsNullOrEmpty(s_file))
            {
                return "errInScreenCapture";
            }
            try
            {
                Size size = (s_outSize.Width > 0 && s_outSize.Height > 0) ? s_outSize : s_frame.Size;
                using (Bitmap output = new Bitmap(s_frame, size))
                {
                    output.Save(s_file, ImageFormat.Png);
                }
                return s_file;
            }
            catch (Exception ex)
            {
                Log("write failed: " + ex.Message);
                return "errInScreenCapture";
            }
        }

        /// <summary>The capture devices ALSA lists in /proc/asound/pcm ("card-device: id : name : playback 1 : capture 1").</summary>
        private static List<string> AudioInputs()
        {
            List<string> inputs = new List<string>();
            try
            {
                foreach (string line in File.ReadAllLines("/proc/asound/pcm"))
                {
                    string[] parts = line.Split(':');
                    if (parts.Length > 2 && parts.Any(p => p.Trim().StartsWith("capture")))
                    {
                        inputs.Add(parts[2].Trim());
                    }
                }
            }
            catch (Exception)
            {
            }
            return inputs;
        }

        // Items, then the current one, each followed by '|'.
        private static string List(IList<string> items)
        {
            StringBuilder sb = new StringBuilder();
            foreach (string item in items)
            {
                sb.Append(item).Append('|');
            }
            sb.Append(items.Count > 0 ? items[0] : "").Append('|');
            return sb.ToString();
        }

        private static int Int(string[] f, int i)
        {
            int value;
            return int.TryParse(f.ElementAtOrDefault(i), out value) ? value : 0;
        }

        private static Size Size(string[] f, int w, int h)
        {
            return new Size(Int(f, w), Int(f, h));
        }

        private static void Log(string line)
        {
            if (s_logFile != null)
            {
                File.AppendAllText(s_logFile, DateTime.Now.ToString("HH:mm:ss.fff") + " " + line + Environment.NewLine);
            }
        }
    }
}
