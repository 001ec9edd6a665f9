/*
 * Plays gomoku in the console: a human and the program take turns placing X and O on a 19 by 19
 * grid until one side has five in a row or every five-cell line holds stones of both sides. All
 * state sits in static fields shared by every method, so call order matters: Main runs INICIAL
 * once, then NEWGAME, then a key loop that hands each key name to ANAKEY. Each move, human or
 * program, goes through MOVEXOD, which updates per-line stone counts (LINP) and per-cell scores
 * (VALUE) and then passes the turn. PRGMAK reads VALUE to pick the program's cell, and wins and
 * ties go through MESSAG, which either exits or calls NEWGAME.
 */
using global::Microsoft.VisualBasic;
using global::Microsoft.VisualBasic.CompilerServices;
using global::System;

namespace gomokuco
{
    [StandardModule]
    internal sealed class gomokuco
    {
        /// <summary>
        /// Direction of the first line completed to five, as T+1: 1 horizontal, 2 diagonal, 3
        /// vertical, 4 reverse diagonal; 0 while none.
        /// </summary>
        private static short WINLINE;

        // Score for player
        private static short IGROK;
        // Current player
        private static short PLAYER;
        // Empty line numbers
        private static short TOTLIN;
        // Attack factor
        private static short ATFAC;
        // Opponent
        private static short OPPON;
        // Score for program
        private static short PROGR;
        // End of play
        private static short GAMEEND;
        // Symbol and colour index that DRAMOV draws: the player, or 0 for a winning stone
        private static short IGT;
        // Line player number
        private static short LIP;
        // Line number
        private static short NUM;
        // Square width and height
        private static short SBX;
        private static short SBY;
        // Line opponent number
        private static short LIO;
        // Temporary value
        private static short TTT;
        /// <summary>
        /// DX and DY are the step MOVEXOD uses to walk along the winning line, picked from WINLINE.
        /// </summary>
        private static short DY;
        // Y-coordinate for the return path
        private static short Y11;
        /// <summary>
        /// X1-Y1 is the first cell of the five-cell line MOVEXOD is updating; the line runs on from
        /// it in direction T.
        /// </summary>
        private static short Y1;
        /// <summary>
        /// X-Y is the current cell, each in 1..MAXNOM, and Y grows upward, so Y = MAXNOM is the top
        /// row on screen. The same pair serves as cursor, as the program's chosen move and, after a
        /// win, as the walk along the line.
        /// </summary>
        private static short Y;
        private static short X;
        private static short X1;
        // X-Y-coordinate for the return path
        private static short X11;
        private static short DX;

        // Screen offset and help output position
        private static int XPOZ;
        private static int YPOZ;
        private static int XHLP;
        private static int YHLP;

        // Maximum size
        private static int MAXNOM;
        // Current cursor position
        private static int KURSX;
        /// <summary>
        /// Screen column and row where Main puts the cursor before waiting for a key; POZA derives
        /// them from X and Y.
        /// </summary>
        private static int KURSY;

        // Maximum score
        private static short MAX;
        // Direction of the threat
        private static short T;
        private static short D;
        private static short J;
        private static short I;
        private static short C;
        /// <summary>
        /// Offset 0..4 of a cell within the five-cell line being updated.
        /// </summary>
        private static short L;
        // Distance between cells
        private static short K;
        // Temporary
        private static short VALU;

        // Text and background color
        private static int PLAN;
        private static int FON;

        // Text strings
        private static string S;
        private static string LIN1;
        private static string LIN2;
        private static string LIN3;
        private static string LIN4;

        /// <summary>
        /// Stones by cell: 0 empty, 1 or 2 the side that played there. Only indices 1..MAXNOM are
        /// ever written, so rows and columns 0 and 20 stay 0, which stops the walk along a winning
        /// line at the edge. LINP[T, x, y, p] counts side p's stones in the line that starts at (x,
        /// y) in direction T.
        /// </summary>
        private static short[,] BOARD = new short[21, 21];
        // The ability to cell for both players 21x21
        private static short[,,] VALUE = new short[21, 21, 3];
        // Possible lines 4x21x21
        private static short[,,,] LINP = new short[4, 21, 21, 3];
        /// <summary>
        /// WEIGHT[n + 1] is what an open line holding n stones of a side adds to that side's VALUE
        /// of each of its cells; WEIGHT[6] = 0 drops a completed line. A line is open for a side
        /// only while the other side has no stone in it.
        /// </summary>
        private static short[] WEIGHT = new short[7];
        private static int[] CVET = new int[3];
        /// <summary>
        /// SIM[1] and SIM[2] are the two sides' symbols; MOVEXOD copies the winner's symbol into
        /// SIM[0] so the winning stones redraw in CVET[0].
        /// </summary>
        private static string[] SIM = new string[3];
        /// <summary>
        /// Name of the last key from ConsoleKey.ToString(), matched as text in ANAKEY.
        /// </summary>
        private static string KLA;
        private static bool FLAG;

        /// <summary>
        /// Runs until VYXOD, MESSAG or BOSS ends the process; each pass handles one key.
        /// </summary>
        [STAThread]
        public static void Main()
        {
            INICIAL();
            NEWGAME();

            while (true)
            {
                Console.CursorVisible = true;
                Console.CursorSize = 100;
                // Keys pressed while the program was moving or a dialog was open are discarded, so
                // they don't turn into moves.
                while (Console.KeyAvailable)
                {
                    Console.ReadKey(true);
                }
                Console.CursorLeft = KURSX;
                Console.CursorTop = KURSY;

                // Wait KeyPressed
                while (!Console.KeyAvailable) { }

                // Get the key
                KLA = Console.ReadKey(true).Key.ToString();

                // Analyze
                ANAKEY();
            }
        }

        /// <summary>
        /// Sets grid geometry, colors, frame strings, help text and weights, and exits if the
        /// largest possible window can't hold board plus help. It must run before NEWGAME, which
        /// draws with these values.
        /// </summary>
        private static void INICIAL()
        {
            MAXNOM = 19;
            SIM[1] = "X";
            SIM[2] = "O";
            // Text color
            PLAN = (int)ConsoleColor.White;
            // Background color
            FON = (int)ConsoleColor.Black;
            // Game field offset
            XPOZ = 2;
            YPOZ = 0;
            SBX = 4;
            SBY = 2;
            // Color scoring
            CVET[1] = (int)ConsoleColor.Cyan;
            CVET[2] = (int)ConsoleColor.Green;
            CVET[0] = (int)ConsoleColor.Red;
            // The help column starts two columns right of the board: 2 + 19 * 4 + 2.
            XHLP = XPOZ + MAXNOM * SBX + 2;
            YHLP = 0;

            // Window size
            // Needed size for 19 cells: height 0 + 19*2 + 2 = 40 rows, width XHLP + 45 = 80 + 45 =
            // 125 columns.
            if (Console.LargestWindowHeight < YPOZ + MAXNOM * SBY + 2)
            {
                Interaction.MsgBox("The screen is too small");
                ProjectData.EndApp();
            }
            if (Console.LargestWindowWidth < XHLP + 45)
            {
                Interaction.MsgBox("The screen is too small");
                ProjectData.EndApp();
            }

            // Window title
            Console.Title = "Gomoku Console";
            // Code page 866 holds the box-drawing characters used in LIN1 to LIN4.
            Console.OutputEncoding = System.Text.Encoding.GetEncoding("cp866");
            // Set window dimensions. Under Mono these setters throw NotSupportedException, and the
            // terminal keeps its own size.
            try
            {
                Console.WindowWidth = XHLP + 45;
                Console.WindowHeight = YPOZ + MAXNOM * SBY + 2;
                // A buffer as tall as the window leaves no scrolling, so the absolute rows used
                // for drawing stay in view.
                Console.BufferHeight = Console.WindowHeight;
            }
            catch (NotSupportedException) { }
            Console.Clear(); // Using the new size

            // Game field
            LIN1 = "┌";
            // Vertical lines
            LIN2 = "│";
            LIN3 = "├";
            LIN4 = "└";

            // Fill the playing field
            for (I = 1; I <= MAXNOM; I++)
            {
                // Each cell adds four characters, matching SBX = 4, so each string ends up 77
                // characters long.
                LIN1 += "───┬";
                LIN2 += "   │";
                LIN3 += "───┼";
                LIN4 += "───┴";
            }

            // The final elements of the strings forming the playing field
            StringType.MidStmtStr(ref LIN1, Strings.Len(LIN1), 1, @"┐");
            // MidStmtStr counts from 1, so position Len swaps the last junction for a corner or
            // edge piece; LIN2 already ends with a vertical bar.
            StringType.MidStmtStr(ref LIN3, Strings.Len(LIN3), 1, @"┤");
            StringType.MidStmtStr(ref LIN4, Strings.Len(LIN4), 1, @"┘");

            Console.BackgroundColor = (ConsoleColor)FON;
            Console.ForegroundColor = (ConsoleColor)PLAN;

            // Auxiliary information
            // <Q>uit
            Console.CursorLeft = XHLP;
            Console.CursorTop = YHLP + 1;
            Console.Write("<Q>uit     (Exit the program)");
            // <B>oss
            Console.CursorLeft = XHLP;
            Console.CursorTop = YHLP + 3;
            Console.Write("<B>oss     (Boss here/gone)");
            // <A>utoplay
            Console.CursorLeft = XHLP;
            Console.CursorTop = YHLP + 5;
            Console.Write("<A>utoplay (Program plays alone)");
            // <Enter> <Space>
            Console.CursorLeft = XHLP;
            Console.CursorTop = YHLP + 7;
            Console.Write("Press <Enter> or <Space> to make your move.");
            // Arrow keys
            Console.CursorLeft = XHLP;
            Console.CursorTop = YHLP + 9;
            Console.Write("Use the keypad keys to move the cursor:");
            Console.CursorLeft = XHLP;
            Console.CursorTop = YHLP + 11;
            Console.Write("            7   8   9");
            Console.CursorLeft = XHLP;
            Console.CursorTop = YHLP + 13;
            Console.Write("            4       6");
            Console.CursorLeft = XHLP;
            Console.CursorTop = YHLP + 15;
            Console.Write("            1   2   3");
            Console.CursorLeft = XHLP;
            Console.CursorTop = YHLP + 17;
            Console.Write("(in this version you can't play with a mouse)");
            // Score
            Console.CursorLeft = XHLP;
            Console.CursorTop = YHLP + 21;
            Console.Write("       Program  :  Player");

            // Cell scores grow steeply with the stones already in a line: one stone gives 4, two
            // 20, three 100, four 500.
            WEIGHT[0] = 0;
            WEIGHT[1] = 0;
            WEIGHT[2] = 4;
            WEIGHT[3] = 20;
            WEIGHT[4] = 100;
            WEIGHT[5] = 500;
            WEIGHT[6] = 0;

            FLAG = false;

            // Seeds Rnd, which PRGMAK uses to break near-ties.
            VBMath.Randomize();
        }

        /// <summary>
        /// Maps the key in KLA to a cursor step, a move or a command, then wraps X and Y into
        /// 1..MAXNOM and recomputes the cursor position.
        /// </summary>
        private static void ANAKEY()
        {
            switch (KLA)
            {
                // Up adds to Y because Y = MAXNOM is drawn at the top.
                case "UpArrow":
                case "NumPad8":
                    checked { ++Y; }
                    break;

                case "DownArrow":
                case "NumPad2":
                    checked { --Y; }
                    break;

                case "LeftArrow":
                case "NumPad4":
                    checked { --X; }
                    break;

                case "RightArrow":
                case "NumPad6":
                    checked { ++X; }
                    break;

                case "Home":
                case "NumPad7":
                    checked
                    {
                        --X;
                        ++Y;
                    }
                    break;

                case "PageDown":
                case "NumPad3":
                    checked
                    {
                        ++X;
                        --Y;
                    }
                    break;

                case "PageUp":
                case "NumPad9":
                    checked
                    {
                        ++X;
                        ++Y;
                    }
                    break;

                case "End":
                case "NumPad1":
                    checked
                    {
                        --X;
                        --Y;
                    }
                    break;

                case "Spacebar":
                case "Enter":
                    // Occupied cells ignore the key. The human's move goes through MOVEXOD like
                    // the program's; if it doesn't win, the program answers at once.
                    if (BOARD[X, Y] == 0)
                    {
                        MOVEXOD();

                        if (GAMEEND != 0)
                        {
                            checked { ++IGROK; }
                            S = "Congratulations, You won!" + "\r";
                            MESSAG();
                        }
                        else
                        {
                            PRGMAK();
                        }
                    }
                    break;

                case "A":
                case "a":
                    AUTOPLAY();
                    break;

                case "B":
                case "b":
                    BOSS();
                    break;

                case "Q":
                case "q":
                    VYXOD();
                    break;
            }

            // Wraps around the edges: stepping left from column 1 lands on column 19. After a game
            // ends and NEWGAME runs, X and Y are the center and pass unchanged.
            if (X < 1)
            {
                X = (short)MAXNOM;
            }
            else if (X > MAXNOM)
            {
                X = 1;
            }

            if (Y < 1)
            {
                Y = (short)MAXNOM;
            }
            else if (Y > MAXNOM)
            {
                Y = 1;
            }

            POZA(); // Set cursor position
        }

        /// <summary>Exit the program</summary>
        private static void VYXOD()
        {
            // Output help information
            S = "Designed by Example Software, 1985" + "\r";
            S += "Modified by J. Doe, 1999" + "\r";
            S += "Console version 1, 13/05/24, size 17920";

            Interaction.MsgBox(S);

            // MsgBox blocks until closed; EndApp then ends the process, so VYXOD never returns.
            ProjectData.EndApp();
        }

        /// <summary>
        /// Lets the program play both sides, since each PRGMAK plays for the current PLAYER and
        /// MOVEXOD then passes the turn. NEWGAME doesn't reset GAMEEND, so once a win or tie has
        /// gone through MESSAG and a new game has started, the loop stops and control returns to
        /// the key loop.
        /// </summary>
        private static void AUTOPLAY()
        {
            do
            {
                PRGMAK();
            }
            while (GAMEEND == 0);
        }

        /// <summary>
        /// Shows S with a Yes/No question; reached after a win or a tie.
        /// </summary>
        private static void MESSAG()
        {
            // Do you want to continue the game
            // No leaves the program. Any other answer starts a new game.
            if (Interaction.MsgBox(S + " New game?", MsgBoxStyle.YesNo) == MsgBoxResult.No)
            {
                VYXOD();
            }
            else
            {
                NEWGAME();
            }
        }

        /// <summary>Make a move</summary>
        private static void MOVEXOD()
        {
            // For each direction T and offset K, the five-cell line that starts K cells back and
            // contains X-Y gets PLAYER's count raised and the VALUE of all its cells adjusted.
            // Then the stone is drawn and, unless it won, the turn passes.
            WINLINE = 0;
            OPPON = (short)(3 - PLAYER);
            GAMEEND = 0;

            // Visit all the cells of the field
            T = 0;
            do
            {
                K = 0;
                do
                {
                    // Start of the line K cells back from X-Y. Math.Sign gives T = 0: (X-K, Y), T
                    // = 1: (X-K, Y-K), T = 2: (X, Y-K), T = 3: (X+K, Y-K); the inner loop below
                    // walks forward from it the opposite way.
                    X1 = (short)(X + Math.Sign(checked(T - 2)) * K);
                    Y1 = (short)(checked(Y - Math.Sign(T) * K));

                    // Keeps only lines whose five cells fit the 19-cell board: a start of 1..15
                    // where the line runs right or up, 5..19 where it runs left. Example: X = 3
                    // horizontally gives valid starts 1, 2 and 3 only. TTT is -1 for a valid line,
                    // 0 otherwise.
                    switch (T)
                    {
                        // Horizontal
                        case 0:
                            TTT = (short)(-(X1 > 0 & X1 < 16 ? 1 : 0));
                            break;

                        case 1:
                            TTT = (short)(-(X1 > 0 & X1 < 16 & Y1 > 0 & Y1 < 16 ? 1 : 0));
                            break;

                        // Vertical
                        case 2:
                            TTT = (short)(-(Y1 > 0 & Y1 < 16 ? 1 : 0));
                            break;

                        case 3:
                            TTT = (short)(-(X1 > 4 & X1 < 20 & Y1 > 0 & Y1 < 16 ? 1 : 0));
                            break;
                    }

                    if (TTT != 0)
                    {
                        // Strength Nth lines T passes thru the point X1-Y1
                        NUM = LINP[T, X1, Y1, PLAYER];
                        checked { ++NUM; }

                        // A side's first stone in a line takes one off TOTLIN; the fifth completes
                        // five in a row and ends the game.
                        if (NUM == 1) { checked { --TOTLIN; } }
                        else if (NUM == 5) { GAMEEND = -1; }

                        LINP[T, X1, Y1, PLAYER] = NUM;

                        // The number of the line for the endgame
                        if (GAMEEND != 0 && WINLINE == 0)
                        {
                            // Records only the first direction that completed, so the win is drawn
                            // along one line.
                            WINLINE = (short)(checked(T + 1));
                        }

                        // Length friendly and enemy lines
                        LIP = LINP[T, X1, Y1, PLAYER];
                        // Counts after this move: LIP for the mover, LIO for the other side in the
                        // same line.
                        LIO = LINP[T, X1, Y1, OPPON];

                        // There can offset from 1 to 4 cells
                        L = 0;
                        // Visits cell X1-Y1 and the four cells after it in direction T.
                        do
                        {
                            // Go back through and adjust the value of neighboring cells
                            X11 = (short)(X1 - Math.Sign(T - 2) * L);
                            Y11 = (short)(Y1 + Math.Sign(T) * L);

                            // While the other side has no stone here the line is open for the
                            // mover, and each cell's share for it moves from WEIGHT[LIP] to
                            // WEIGHT[LIP+1]. Example: the third stone adds 100 - 20 = 80 to each
                            // of the five cells.
                            if (LIO == 0)
                            {
                                VALUE[X11, Y11, PLAYER] = (short)(checked(VALUE[X11, Y11, PLAYER] + WEIGHT[checked(LIP + 1)] - WEIGHT[LIP]));
                            }
                            else if (LIP == 1)
                            {
                                // The mover's first stone in a line the other side already holds
                                // closes it for that side, so its share WEIGHT[LIO+1] comes off
                                // the other side's VALUE of every cell. Later stones find LIP
                                // above 1 and leave it alone.
                                checked { VALUE[X11, Y11, OPPON] -= WEIGHT[LIO + 1]; }
                            }

                            checked { ++L; }
                        }
                        while (L <= 4);
                    }

                    // Move to the right point
                    checked { ++K; }
                }
                while (K <= 4);

                checked { ++T; }
            }
            while (T <= 3);

            // Set a point on the Player
            BOARD[X, Y] = PLAYER;

            // Output the current point
            IGT = PLAYER;
            // A winning stone isn't drawn on its own: the five cells of the line are redrawn in
            // the win color instead, and PLAYER is left unchanged.
            if (GAMEEND != 0)
            {
                switch (WINLINE)
                {
                    case 1:
                        {
                            // Horizontal
                            DX = 1;
                            DY = 0;
                        }
                        break;

                    case 2:
                        {
                            // Diagonal
                            DX = 1;
                            DY = 1;
                        }
                        break;

                    case 3:
                        {
                            // Vertical
                            DX = 0;
                            DY = 1;
                        }
                        break;

                    case 4:
                        {
                            // Reverse Diagonal
                            DX = -1;
                            DY = 1;
                        }
                        break;
                }

                // Index 0 selects CVET[0] in DRAMOV; SIM[0] takes the winner's symbol.
                IGT = 0; // Empty
                SIM[IGT] = SIM[PLAYER];

                // Going back along the line
                while (!(BOARD[X + DX, Y + DY] == 0) & BOARD[X + DX, Y + DY] == PLAYER)
                {
                    // Moves forward to the last stone of the row in direction DX-DY, then the loop
                    // below draws five cells back from there. The walk stops at the first cell not
                    // held by PLAYER; border cells hold 0, so it stays inside BOARD.
                    X = (short)(checked(X + DX));
                    Y = (short)(checked(Y + DY));
                }

                I = 1;
                do
                {
                    DRAMOV(X, Y);

                    X = (short)(checked(X - DX));
                    Y = (short)(checked(Y - DY));
                    checked { ++I; }
                }
                while (I <= 5);

                // Hides the cursor before the end-of-game message.
                Console.CursorVisible = false;
            }
            else
            {
                DRAMOV(X, Y);
                // Passes the turn; the next MOVEXOD places for the other side.
                PLAYER = OPPON;
                POZA(); // Set cursor position to previously
            }

            FLAG = true;
        }

        /// <summary>
        /// Draws SIM[IGT] in color CVET[IGT] at the center of cell XX-YY. Example: cell (1, 19)
        /// maps to column 2 + 0 + 2 = 4 and row 0 + 0 + 1 = 1, the middle of the top-left box.
        /// </summary>
        private static void DRAMOV(int XX, int YY)
        {
            Console.CursorLeft = checked(XPOZ + (XX - 1) * SBX + 2);
            Console.CursorTop = checked((MAXNOM - YY) * SBY + YPOZ + 1);
            Console.ForegroundColor = (ConsoleColor)CVET[IGT];
            Console.Write(SIM[IGT]);
        }

        /// <summary>
        /// Hides the board by shrinking the window while a Yes/No box is open; No ends the process,
        /// Yes restores the saved width.
        /// </summary>
        private static void BOSS()
        {
            J = (short)Console.WindowWidth;
            // A width of 1 column hides the board while the dialog is open. The saved width J is
            // restored afterwards. Under Mono the width can't be set, and the board stays.
            try { Console.WindowWidth = 1; } catch (NotSupportedException) { }

            // Do you want to continue the game
            if (Interaction.MsgBox("Continue?", MsgBoxStyle.YesNo, "") == MsgBoxResult.No)
            {
                ProjectData.EndApp();
            }

            try { Console.WindowWidth = J; } catch (NotSupportedException) { }
        }

        /// <summary>
        /// Cursor position for X-Y, using the same mapping as DRAMOV; Main applies it before the
        /// next key.
        /// </summary>
        private static void POZA()
        {
            KURSX = checked((X - 1) * SBX + XPOZ + 2);
            KURSY = checked((MAXNOM - Y) * SBY + YPOZ + 1);
        }

        /// <summary>Move the program for the player
        ///</summary>
        private static void PRGMAK()
        {
            // A tie is declared only here, before the program moves: TOTLIN at 0 means every line
            // holds stones of both sides, so no five can form.
            if (TOTLIN <= 0)
            {
                // There are no unoccupied cells
                S = "Tie game!" + "\r";
                GAMEEND = -1;
                MESSAG();
            }
            else
            {
                OPPON = (short)(3 - PLAYER);
                // Any empty cell beats this start value, so a move is found whenever a cell is
                // free.
                MAX = -32767; // A small number
                X = 10; // Try always starting from the center
                Y = 10;

                // An empty center is kept unless some cell scores above 4.
                if (BOARD[X, Y] == 0) // If the center is empty
                {
                    MAX = 4; // Along at least need to go
                }

                // Search the place where you need to go
                for (I = 1; I <= MAXNOM; I++)
                {
                    for (J = 1; J <= MAXNOM; J++)
                    {
                        if (BOARD[I, J] == 0) // If the cell is empty
                        {
                            // Bid for the impact of the move
                            VALU = (short)Math.Round(VALUE[I, J, PLAYER] * (16 + ATFAC) / 16 + VALUE[I, J, OPPON] + VBMath.Rnd() * 4);

                            // VALU adds the mover's own score scaled by (16 + ATFAC) / 16 in
                            // integer arithmetic, the other side's score and a random part below
                            // 4. Example: own 80, other 20, ATFAC 4: 80 * 20 / 16 = 100, plus 20,
                            // plus the random part gives 120 to 124 after rounding.
                            if (VALU > MAX)
                            {
                                X = I;
                                Y = J;
                                MAX = VALU;
                            }
                        }
                    }
                }

                // Plays the chosen cell for the current PLAYER, which also passes the turn.
                MOVEXOD();

                if (GAMEEND != 0)
                {
                    checked { ++PROGR; }
                    S = "I won!" + "\r";
                    MESSAG();
                }
            }
        }

        /// <summary>
        /// Draws the empty grid and the score; DRAMOV puts stones into the spaces this leaves.
        /// </summary>
        private static void RIBOARD()
        {
            Console.BackgroundColor = (ConsoleColor)FON;
            Console.ForegroundColor = (ConsoleColor)PLAN;

            // Draw the playing field
            Console.CursorLeft = XPOZ;
            Console.CursorTop = YPOZ;
            Console.Write(LIN1);
            for (I = 1; I <= MAXNOM; I++)
            {
                Console.CursorLeft = XPOZ;
                Console.CursorTop = checked(YPOZ + I * SBY - 1);
                Console.Write(LIN2);

                Console.CursorLeft = XPOZ;
                Console.CursorTop = checked(YPOZ + I * SBY);
                Console.WriteLine(LIN3);
            }
            Console.CursorLeft = XPOZ;
            Console.CursorTop = YPOZ + MAXNOM * SBY;
            Console.Write(LIN4);

            // Output score
            Console.CursorTop = YHLP + 22;
            // Scores sit under the heading INICIAL drew; Conversion.Str puts a space before a
            // non-negative number.
            Console.ForegroundColor = (ConsoleColor)PLAN;
            Console.CursorLeft = XHLP + 10;
            Console.Write(Conversion.Str(PROGR));
            Console.CursorLeft = XHLP + 18;
            Console.Write(Conversion.Str(IGROK));
        }

        // Start a new game
        private static void NEWGAME()
        {
            // Initialize the game board
            for (I = 1; I <= MAXNOM; I++)
            {
                // Clears stones, cell scores and line counts for every cell and both sides.
                for (J = 1; J <= MAXNOM; J++)
                {
                    BOARD[I, J] = 0;
                    for (C = 1; C <= 2; C++)
                    {
                        VALUE[I, J, C] = 0;
                        for (D = 0; D <= 3; D++)
                        {
                            LINP[D, I, J, C] = 0;
                        }
                    }
                }
            }

            // Side 1 (X) moves first. TOTLIN starts at 2040: 285 horizontal, 285 vertical and 225
            // lines for each diagonal make 1020 five-cell lines, each counted once per side.
            PLAYER = 1;

            // The number of empty lines
            TOTLIN = (short)(checked((MAXNOM * (MAXNOM - 4) + (MAXNOM - 4) * (MAXNOM - 4)) * 4));

            // Math.Round rounds half to even, so 19 / 2 + 1 = 10.5 gives 10, the center cell.
            X = (short)Math.Round(MAXNOM / 2d + 1d);
            Y = X;

            // Programs change the degree of aggression depending on how player win
            ATFAC = (short)(IGROK / 2);
            // ATFAC is half the human's wins, capped at 15, and raises the program's weight on its
            // own lines. Example: 7 human wins give 3, scaling own scores by 19/16.
            if (ATFAC > 15) ATFAC = 15;

            RIBOARD();
            POZA(); // Set cursor position
            FLAG = true;

            // Clean out the keyboard buffer
            while (Console.KeyAvailable) { Console.ReadKey(true); }
            Console.CursorVisible = true;
        }
    }
}
