/*
 * Checks rules by calling the module directly: a win of five in each of four directions, the
 * program blocking the player's four, and how TOTLIN falls as stones enter lines of five.
 */
using Xunit;

namespace gomokuco.Tests
{
    public class RuleTests
    {
        [Theory]
        [InlineData(1, 0, 1, false)]
        [InlineData(1, 0, 1, true)]
        [InlineData(1, 1, 2, false)]
        [InlineData(1, 1, 2, true)]
        [InlineData(0, 1, 3, false)]
        [InlineData(0, 1, 3, true)]
        [InlineData(-1, 1, 4, false)]
        [InlineData(-1, 1, 4, true)]
        public void FiveInEachDirectionWin_TheRunIsTracedFromEitherEnd(int dx, int dy, int winline, bool lastAtFarEnd)
        {
            Game.Start();
            // With lastAtFarEnd, offsets 0..3 come first and 4 wins. Otherwise 4,1,2,3 come first,
            // and the winning stone lands at offset 0.
            var order = lastAtFarEnd ? new[] { 0, 1, 2, 3, 4 } : new[] { 4, 1, 2, 3, 0 };
            for (var i = 0; i < 4; i++)
            {
                Game.Play(8 + order[i] * dx, 8 + order[i] * dy);
                // O's stones on 1,1 3,1 5,1 7,1 are spaced apart, so they never form a line.
                Game.Play(1 + 2 * i, 1);
            }
            Game.Play(8 + order[4] * dx, 8 + order[4] * dy);
            Assert.Equal(-1, Game.Get("GAMEEND"));
            Assert.Equal(winline, Game.Get("WINLINE"));
            // The five are redrawn from the far end back, which leaves X,Y one step before the run.
            Assert.Equal((8 - dx) + "," + (8 - dy), Game.Get("X") + "," + Game.Get("Y"));
        }

        [Fact]
        public void TheProgramBlocksThePlayersFour()
        {
            Game.Start();
            for (var i = 0; i < 3; i++)
            {
                // X on 5..7 of row 10, then 8,10 makes four from 5 to 8. PRGMAK must close one of
                // its two open ends.
                Game.Play(5 + i, 10);
                Game.Play(1 + 2 * i, 1);
            }
            Game.Play(8, 10);
            Game.Call("PRGMAK");
            Assert.True(Game.Board[4, 10] == 2 || Game.Board[9, 10] == 2);
        }

        [Fact]
        public void EachPlayersFirstStoneInALineOfFiveCountsTowardsTheTieOnce()
        {
            Game.Start();
            // 2040 is two counts (one per player) for each of the board's 1020 lines of five. A
            // middle cell lies on 20 of them, so X on 10,10 gives 2020 and O on 11,10 gives 2000.
            Assert.Equal(2040, Game.Get("TOTLIN"));
            Game.Play(10, 10);
            Assert.Equal(2020, Game.Get("TOTLIN"));
            Game.Play(11, 10);
            Assert.Equal(2000, Game.Get("TOTLIN"));
            // Of the 20 lines through 10,11, the four upright ones that hold 10,10 count no more.
            Game.Play(10, 11);
            Assert.Equal(1984, Game.Get("TOTLIN"));
        }
    }
}
