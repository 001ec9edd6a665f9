''' <summary>
''' Checks game rules on a shown form through Game: which board cell a left click at a pixel hits,
''' that five in a row in each tested direction ends the game, sets WINLINE and turns the cells red,
''' and that PRGMAK blocks an open four.
''' </summary>
Public Class RuleTests
	<Theory>
	<InlineData(0, 0, "1,19")>
	<InlineData(303, 303, "19,1")>
	<InlineData(304, 0, "")>
	<InlineData(0, 304, "")>
	Public Sub ALeftClickPlaysOnTheCellUnderIt_NoneOutsideTheGrid(x As Integer, y As Integer, cell As String)
		Using game As New Game()
			game.Click(MouseButtons.Left, x, y)
			' Lists every cell holding a 1, so an empty string means the click placed nothing.
			Assert.Equal(cell, String.Join(" ", From i In Enumerable.Range(1, 19), j In Enumerable.Range(1, 19) Where game.Board(i, j) = 1 Select i & "," & j))
		End Using
	End Sub

	<Theory>
	<InlineData(1, 0, 1)>
	<InlineData(1, 1, 2)>
	<InlineData(0, 1, 3)>
	<InlineData(-1, 1, 4)>
	Public Sub FiveInEachDirectionWinAndTurnRed(dx As Integer, dy As Integer, winline As Short)
		Using game As New Game()
			For i = 0 To 3
				game.Play(8 + i * dx, 8 + i * dy)
				' The other side's stones sit at odd X on row 1, so they never form a line.
				game.Play(1 + 2 * i, 1)
			Next
			game.Play(8 + 4 * dx, 8 + 4 * dy)
			Assert.Equal(-1S, game("GAMEEND"))
			Assert.Equal(winline, game("WINLINE"))
			Assert.All(Enumerable.Range(0, 5), Sub(i) Assert.Contains(Color.Red.ToArgb(), game.Colours(8 + i * dx, 8 + i * dy)))
		End Using
	End Sub

	<Fact>
	Public Sub TheProgramBlocksThePlayersFour()
		Using game As New Game()
			For i = 0 To 2
				game.Play(5 + i, 10)
				game.Play(1 + 2 * i, 1)
			Next
			' This makes an open four at 5..8 on row 10, and PRGMAK must then take one of its
			' ends, 4 or 9.
			game.Play(8, 10)
			game.Call("PRGMAK")
			Assert.True(game.Board(4, 10) = 2 OrElse game.Board(9, 10) = 2)
		End Using
	End Sub
End Class
