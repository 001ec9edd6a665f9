/*
 * Checks each job of the game from the outside. Tests whose job ends the program start it through
 * Terminal in a tmux pane and read back the message boxes it answered from the log file. The
 * others reset the module's static state with Game.Start and drive it through its fields and
 * routines by reflection, with Boxes answering any message box on this thread. Tests run one at a
 * time because the assembly turns off parallel runs, and they all share that static state.
 */
using System.Linq;
using System.Text.RegularExpressions;
using Xunit;

namespace gomokuco.Tests
{
    /// <summary>One test a job of ../shared/JOBS.md. The jobs that end the program run it as a
    /// child process in a terminal; the others call its module in this process.</summary>
    public class JobTests
    {
        const string Credits = "Designed by Example Software, 1985\rModified by J. Doe, 1999\rConsole version 1, 13/05/24, size 17920";

        /// <summary>
        /// A border row of the grid: left corner, 18 groups of three lines plus a joint, three more
        /// lines and the right corner, so it spans 19 cells.
        /// </summary>
        static string Row(char left, char middle, char right) => "  " + left + string.Concat(Enumerable.Repeat("───" + middle, 18)) + "───" + right;
        /// <summary>
        /// The cursor as "x,y", the same form the tests write their expected cells in.
        /// </summary>
        static string At() => Game.Get("X") + "," + Game.Get("Y");

        /// <summary>Enter on the cursor's cell ends the game with the message; Yes to a new one.</summary>
        static void EnterEndsTheGame(string message)
        {
            // Yes answers the end-of-game box so a new game starts at once; disposing stops the
            // timer before the next test.
            using (var boxes = new Boxes("Yes"))
            {
                Game.Key("Enter");
                // Exactly one box opens, and its text is the message followed by " New game?".
                Assert.Equal(new[] { message + " New game?" }, boxes.Texts);
            }
        }

        [Fact]
        public void C1_StartShowsTitleGridHelpScoresAndCursorOnTheMiddle()
        {
            using (var terminal = new Terminal(130, 42))
            {
                terminal.Ready();
                // Pane padding is trimmed so that EndsWith can compare the text to the right of
                // the grid.
                var lines = terminal.Screen().Split('\n').Select(line => line.TrimEnd()).ToArray();
                Assert.Equal("Gomoku Console", terminal.Show("#{pane_title}"));
                Assert.Equal(Row('┌', '┬', '┐'), lines[0]);
                Assert.Equal(Row('└', '┴', '┘'), lines[38]);
                Assert.EndsWith("│ <Q>uit     (Exit the program)", lines[1]);
                Assert.EndsWith("│        Program  :  Player", lines[21]);
                Assert.EndsWith("┤            0       0", lines[22]);
            }
        }

        [Fact]
        public void C2_ScreenTooSmallSaysSoAndEnds()
        {
            // At 100 by 30 the pane is too small. The single box is answered OK, and the program
            // exits with 0 before it draws any grid.
            using (var terminal = new Terminal(100, 30, "OK"))
            {
                terminal.Until(() => terminal.Boxes.Contains("exit="));
                Assert.Equal("The screen is too small\nexit=0\n", terminal.Boxes);
                Assert.DoesNotContain("┌", terminal.Screen());
            }
        }

        [Fact]
        public void C3_KeysMoveTheCursorInEightDirectionsAndWrapAtTheEdges()
        {
            Game.Start();
            // Each arrow key and its numeric keypad twin move one step from 10,10. Up raises Y, so
            // Home (left and up) goes to 9,11.
            foreach (var (keys, to) in new[] {
                (new[] { "UpArrow", "NumPad8" }, "10,11"), (new[] { "DownArrow", "NumPad2" }, "10,9"),
                (new[] { "LeftArrow", "NumPad4" }, "9,10"), (new[] { "RightArrow", "NumPad6" }, "11,10"),
                (new[] { "Home", "NumPad7" }, "9,11"), (new[] { "PageUp", "NumPad9" }, "11,11"),
                (new[] { "End", "NumPad1" }, "9,9"), (new[] { "PageDown", "NumPad3" }, "11,9") })
            {
                foreach (var key in keys)
                {
                    Game.MoveTo(10, 10);
                    Game.Key(key);
                    Assert.True(At() == to, key + " went to " + At());
                }
            }
            // From 1,19, Home takes x from 1 to 19 and y from 19 to 1, wrapping on both axes.
            // PageDown then wraps back to 1,19.
            Game.MoveTo(1, 19);
            Game.Key("Home");
            Assert.Equal("19,1", At());
            Game.Key("PageDown");
            Assert.Equal("1,19", At());
        }

        [Fact]
        public void C4_EnterOrSpacePlaysXAndTheProgramAnswersO_NotOnATakenCell()
        {
            Game.Start();
            // The cursor starts on 10,10. X (1) lands there, and the program answers with exactly
            // one O (2).
            Game.Key("Enter");
            Assert.Equal(1, Game.Board[10, 10]);
            Assert.Single(Game.Board.Cast<short>(), cell => cell == 2);
            // Space on a taken cell places nothing, so the count stays at 2.
            Game.MoveTo(10, 10);
            Game.Key("Spacebar");
            Assert.Equal(2, Game.Stones);
            Game.MoveTo(1, 1);
            Game.Key("Spacebar");
            Assert.Equal(1, Game.Board[1, 1]);
            Assert.Equal(4, Game.Stones);
        }

        [Fact]
        public void C5_PlayersFiveWins_YesStartsANewGameWithTheScoreAndAttackFactorUp()
        {
            Game.Start();
            // IGROK starts at 1, so the expected 2 shows that the win added one.
            Game.Set("IGROK", (short)1);
            foreach (var x in new[] { 3, 4, 5, 6 })
            {
                // Play hands the turn over without a program reply: X goes on 3..6 of row 5 and O
                // on row 15.
                Game.Play(x, 5);
                Game.Play(x, 15);
            }
            // Enter on 7,5 completes X's five from 3,5 to 7,5.
            Game.MoveTo(7, 5);
            EnterEndsTheGame("Congratulations, You won!\r");
            Assert.Equal(2, Game.Get("IGROK"));
            Assert.Equal(1, Game.Get("ATFAC"));
            Assert.Equal(0, Game.Stones);
        }

        [Fact]
        public void C6_TheProgramCompletesItsFourAndWins()
        {
            Game.Start();
            // The X stones in column 1 are two apart, so they never make a line, while O gets four
            // in a row on 5..8 of row 15. After X's Enter on 19,1, the program completes its five
            // and wins.
            for (var i = 0; i < 4; i++)
            {
                Game.Play(1, 1 + 2 * i);
                Game.Play(5 + i, 15);
            }
            Game.MoveTo(19, 1);
            EnterEndsTheGame("I won!\r");
            Assert.Equal(1, Game.Get("PROGR"));
            Assert.Equal(0, Game.Get("IGROK"));
        }

        [Fact]
        public void C7_WhenNoLineOfFiveIsOpenTheGameIsATie()
        {
            Game.Start();
            // Two columns of X, two of O, shifted by one each row: every line of five holds both.
            var cells = (from y in Enumerable.Range(1, 19) from x in Enumerable.Range(1, 19) select (x, y)).ToLookup(c => (c.x / 2 + c.y) % 2);
            var (xs, os) = (cells[0].ToList(), cells[1].ToList());
            var i = 0;
            // Pairs are played until TOTLIN reaches 0. The X cell that comes next is then played
            // with Enter, which must end the game as a tie.
            for (; Game.Get("TOTLIN") > 0; i++)
            {
                Game.Play(xs[i].x, xs[i].y);
                Game.Play(os[i].x, os[i].y);
            }
            Game.MoveTo(xs[i].x, xs[i].y);
            EnterEndsTheGame("Tie game!\r");
            Assert.Equal(0, Game.Stones);
        }

        [Fact]
        public void C8_AutoplayPlaysBothSidesToTheEnd_NoShowsTheCreditsAndEnds()
        {
            using (var terminal = new Terminal(130, 42, "No", "OK"))
            {
                // Pressing "a" every half second makes the program play both sides. The first box
                // is answered No, and the credits box is answered OK.
                terminal.Until(() => terminal.Boxes.Contains("exit="), "a");
                // This counts X or O stones drawn with a red foreground code (31 or 91). A program
                // win must show exactly five of them; otherwise the first box must be the tie.
                var red = Regex.Matches(terminal.Screen(colours: true), @"\x1b\[[39]1m[XO]").Count;
                Assert.True(terminal.Boxes.StartsWith("I won!\r New game?\n") ? red == 5 : terminal.Boxes.StartsWith("Tie game!\r New game?\n"), terminal.Boxes + red);
                Assert.EndsWith(Credits + "\nexit=0\n", terminal.Boxes);
            }
        }

        [Fact]
        public void C9_BossAsksToContinue_YesGoesBackAndNoEnds()
        {
            using (var terminal = new Terminal(130, 42, "Yes", "No"))
            {
                terminal.Ready();
                // "b" brings up Continue?. Yes goes back, which Enter proves by putting an X on
                // the screen. A second "b" asks again, and No ends the program.
                terminal.Send("b");
                terminal.Until(() => terminal.Boxes.Contains("Continue?"));
                terminal.Until(() => terminal.Screen().Contains(" X "), "Enter");
                terminal.Until(() => terminal.Boxes.Contains("exit="), "b");
                Assert.Equal("Continue?\nContinue?\nexit=0\n", terminal.Boxes);
            }
        }

        [Fact]
        public void C10_QuitShowsTheCreditsAndEnds()
        {
            using (var terminal = new Terminal(130, 42, "OK"))
            {
                // "q" is sent every half second until the program exits, and the only box is the
                // credits, answered OK.
                terminal.Until(() => terminal.Boxes.Contains("exit="), "q");
                Assert.Equal(Credits + "\nexit=0\n", terminal.Boxes);
            }
        }
    }
}
