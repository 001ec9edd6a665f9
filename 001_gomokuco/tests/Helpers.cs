using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace gomokuco.Tests
{
    /// <summary>Answers each message box that opens on this thread with the next answer (OK once
    /// they run out), after keeping its text and calling Seen.</summary>
    sealed class Boxes : IDisposable
    {
        public readonly List<string> Texts = new List<string>();
        public Action<string> Seen = delegate { };
        readonly System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 50 };

        public Boxes(params string[] answers)
        {
            var queue = new Queue<string>(answers);
            timer.Tick += delegate
            {
                foreach (var box in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "MessageBoxForm" && f.DialogResult == DialogResult.None).ToList())
                {
                    var text = (string)box.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(box);
                    Texts.Add(text);
                    Seen(text);
                    box.DialogResult = (DialogResult)Enum.Parse(typeof(DialogResult), queue.Count > 0 ? queue.Dequeue() : "OK");
                }
            };
            timer.Start();
        }

        public void Dispose() => timer.Dispose();
    }

    /// <summary>The game's own module, reached by reflection in this process.</summary>
    static class Game
    {
        public static readonly Type Module = Type.GetType("gomokuco.gomokuco, gomokuco", true);
        const BindingFlags Private = BindingFlags.NonPublic | BindingFlags.Static;

        public static short Get(string field) => (short)Module.GetField(field, Private).GetValue(null);
        public static void Set(string field, object value) => Module.GetField(field, Private).SetValue(null, value);
        public static void Call(string method) => Module.GetMethod(method, Private).Invoke(null, null);
        public static short[,] Board => (short[,])Module.GetField("BOARD", Private).GetValue(null);
        public static int Stones => Board.Cast<short>().Count(cell => cell != 0);

        /// <summary>INICIAL ends a process that has no terminal ("The screen is too small"), so a
        /// test sets what the rules read from it and starts with the program's own NEWGAME.</summary>
        public static void Start()
        {
            Set("MAXNOM", 19);
            Set("WEIGHT", new short[] { 0, 0, 4, 20, 100, 500, 0 });
            Set("IGROK", (short)0);
            Set("PROGR", (short)0);
            Call("NEWGAME");
        }

        /// <summary>A key as Main hands it on.</summary>
        public static void Key(string key)
        {
            Set("KLA", key);
            Call("ANAKEY");
        }

        public static void MoveTo(int x, int y)
        {
            Set("X", (short)x);
            Set("Y", (short)y);
        }

        /// <summary>The current player's stone on x,y through MOVEXOD, which hands the turn on.</summary>
        public static void Play(int x, int y)
        {
            MoveTo(x, y);
            Call("MOVEXOD");
        }
    }

    /// <summary>The built game as a user starts it, through luit in a detached tmux session of
    /// an xterm; Harness answers its message boxes and writes their texts to Log.</summary>
    sealed class Terminal : IDisposable
    {
        static int count;
        readonly string name = "gomokuco" + Process.GetCurrentProcess().Id + "_" + ++count;
        public readonly string Log = Path.GetTempFileName();

        public Terminal(int width, int height, params string[] answers)
        {
            var exe = new Uri(typeof(Terminal).Assembly.CodeBase).LocalPath;
            Tmux($"new-session -d -s {name} -x {width} -y {height} \"TERM=xterm luit -encoding CP866 mono '{exe}' '{Log}' {string.Join(" ", answers)}; echo exit=$? >> '{Log}'; sleep 600\"");
        }

        public string Screen(bool colours = false) => Tmux($"capture-pane -p {(colours ? "-e " : "")}-t {name}");
        public string Show(string format) => Tmux($"display -p -t {name} '{format}'").Trim();
        public string Boxes => File.ReadAllText(Log);
        public void Send(string key) => Tmux($"send-keys -t {name} {key}");

        /// <summary>Waits until the game waits for a key: Main puts the cursor on its cell only
        /// after it has dropped the keys typed ahead.</summary>
        public void Ready() => Until(() => Show("#{cursor_x},#{cursor_y}") == "40,19" && Screen().Contains("0       0"));

        /// <summary>Waits until done, sending key (if any) every half second meanwhile.</summary>
        public void Until(Func<bool> done, string key = null)
        {
            for (var end = DateTime.Now.AddSeconds(30); !done(); Thread.Sleep(500))
            {
                Assert.True(DateTime.Now < end, "Timed out. Boxes: " + Boxes + "\nScreen:\n" + Screen());
                if (key != null) Send(key);
            }
        }

        public void Dispose() => Tmux($"kill-session -t {name}");

        static string Tmux(string arguments)
        {
            var start = new ProcessStartInfo("tmux", arguments) { UseShellExecute = false, RedirectStandardOutput = true, StandardOutputEncoding = Encoding.UTF8 };
            using (var process = Process.Start(start))
            {
                var output = process.StandardOutput.ReadToEnd();
                process.WaitForExit();
                return output;
            }
        }
    }

    static class Harness
    {
        /// <summary>Runs the game's Main in this process for Terminal: each message box's text is
        /// added to the file args[0], and the box is answered by the next of args[1..].</summary>
        [STAThread]
        static void Main(string[] args)
        {
            new Boxes(args.Skip(1).ToArray()).Seen = text => File.AppendAllText(args[0], text + "\n");
            Game.Module.Assembly.EntryPoint.Invoke(null, null);
        }
    }
}
