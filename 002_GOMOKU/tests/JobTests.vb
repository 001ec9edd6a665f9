''' <summary>One test a job of ../shared/JOBS.md. The jobs that end the program run it as a child
''' process; the others show the form in this process.</summary>
Public Class JobTests
	''' <summary>
	''' The credits message that each child-process run expects to see logged just before the
	''' process ends.
	''' </summary>
	Private Const Credits = "Designed by Example Software, 1985" & vbCr & "Modified by Sam Sample, Sampletown, 1999" & vbCr & "version 5, 13/05/23, size 26112"

	<Fact>
	Public Sub W1_StartShowsTheWholeBoardTheHelpTheScoresAndTheCursorOnTheMiddle()
		Using game As New Game()
			Dim board = game.Part("pbPOLE")
			Assert.True(board.Width >= 305 AndAlso board.Height >= 305, "The board picture is " & board.Size.ToString())
			' By the cell layout in Colours, cell 19 covers pixels 289 to 303, so pixel 304,304 is
			' on the bottom-right edge just past the last cell and should be grey.
			Assert.Equal(Color.FromArgb(128, 128, 128).ToArgb(), CType(game("POLE"), Bitmap).GetPixel(304, 304).ToArgb())
			Assert.Contains("<Q>uit     (Exit the program)", game.Part("Ltext").Text)
			Assert.Equal({"0", "0"}, {game.Part("Lprog").Text, game.Part("Lplay").Text})
			Assert.True(game.Part("Lprog").Visible AndAlso game.Part("Lplay").Visible AndAlso game.Part("Kurs").Visible)
			' Cell 10,10 starts at pixel (10-1)*16+1 = 145 across and (19-10)*16+1 = 145 down, so
			' the cursor must sit there.
			Assert.Equal(New Point(145, 145), game.Part("Kurs").Location)
		End Using
	End Sub

	<Fact>
	Public Sub W2_KeysMoveTheCursorInEightDirectionsAndWrapAtTheEdges()
		Using game As New Game()
			' Each entry is a main key, its numpad twin and where that key takes the cursor from
			' 10,10; Y grows upward, so Up gives 10,11.
			For Each move In {(Keys.Up, Keys.NumPad8, "10,11"), (Keys.Down, Keys.NumPad2, "10,9"),
			                  (Keys.Left, Keys.NumPad4, "9,10"), (Keys.Right, Keys.NumPad6, "11,10"),
			                  (Keys.Home, Keys.NumPad7, "9,11"), (Keys.PageUp, Keys.NumPad9, "11,11"),
			                  (Keys.End, Keys.NumPad1, "9,9"), (Keys.PageDown, Keys.NumPad3, "11,9")}
				For Each key In {move.Item1, move.Item2}
					game.MoveTo(10, 10)
					game.Key(key)
					Assert.True(game.At = move.Item3, key.ToString() & " went to " & game.At)
				Next
			Next
			' From 1,19, Home (up-left) wraps both ways: X 0 becomes 19 and Y 20 becomes 1.
			' PageDown then wraps back, and the cursor lands at pixel (1-1)*16+1, (19-19)*16+1 =
			' 1,1.
			game.MoveTo(1, 19)
			game.Key(Keys.Home)
			Assert.Equal("19,1", game.At)
			game.Key(Keys.PageDown)
			Assert.Equal("1,19", game.At)
			Assert.Equal(New Point(1, 1), game.Part("Kurs").Location)
		End Using
	End Sub

	<Fact>
	Public Sub W3_EnterOrSpacePlaysACyanX_TheProgramAGreenO_NotOnATakenCell()
		Using game As New Game()
			' The cursor starts on 10,10, so Enter plays 1 there; the program then answers with a
			' 2 and leaves X,Y on its own stone.
			game.Key(Keys.Enter)
			Assert.Equal(1S, game.Board(10, 10))
			Assert.Contains(Color.Cyan.ToArgb(), game.Colours(10, 10))
			Assert.Equal(2S, game.Board(game("X"), game("Y")))
			Assert.Contains(Color.Lime.ToArgb(), game.Colours(game("X"), game("Y")))
			' The cursor still sits on the program's stone, so Space must not play and the count
			' stays 2.
			game.Key(Keys.Space)
			Assert.Equal(2, game.Stones)
			game.MoveTo(1, 1)
			game.Key(Keys.Space)
			Assert.Equal(1S, game.Board(1, 1))
			Assert.Equal(4, game.Stones)
		End Using
	End Sub

	<Fact>
	Public Sub W4_ALeftClickPlaysOnItsCell_ARightClickIsTheBossKey()
		Using game As New Game(), boxes As New Boxes("Yes")
			' Pixel 37,37 is in column 37\16 = 2 and row 2, which is cell x = 3, y = 19 - 2 = 17.
			game.Click(MouseButtons.Left, 2 * 16 + 5, 2 * 16 + 5)
			Assert.Equal(1S, game.Board(3, 17))
			Assert.Equal(2, game.Stones)
			game.Click(MouseButtons.Right, 5, 5)
			Assert.Equal({"Continue?"}, boxes.Texts)
			Assert.Equal(2, game.Stones)
		End Using
	End Sub

	<Fact>
	Public Sub W5_PlayersFiveTurnsRed_YesStartsANewGameWithTheScoreUp()
		Using game As New Game(), boxes As New Boxes("Yes")
			' Play places the current side's stone and hands on the turn, so the player builds
			' 3..6 on row 5 and the other side builds 3..6 on row 15.
			For x = 3 To 6
				game.Play(x, 5)
				game.Play(x, 15)
			Next
			Dim red = 0
			' Seen runs while the box is still open, before Yes clears the board, so the red cells
			' can still be counted.
			boxes.Seen = Sub(text) red = Enumerable.Range(3, 5).Count(Function(x) game.Colours(x, 5).Contains(Color.Red.ToArgb()))
			game.MoveTo(7, 5)
			game.Key(Keys.Enter)
			Assert.Equal({"Congratulations, You won!" & vbCr & " New game?"}, boxes.Texts)
			Assert.Equal(5, red)
			Assert.Equal("1", game.Part("Lplay").Text)
			Assert.Equal(0, game.Stones)
		End Using
	End Sub

	<Fact>
	Public Sub W5_NoClosesTheFormWhichShowsTheCreditsAndEnds()
		' After the last Play, the cursor is on 6,6. Next (PageDown) moves it down-right to 7,5,
		' and Return completes the five. No declines a new game, and OK answers the credits.
		Assert.Equal("Congratulations, You won!" & vbCr & " New game?" & vbLf & Credits & vbLf & "exit=0",
		             Game.RunChild("3,5 3,6 4,5 4,6 5,5 5,6 6,5 6,6 Next Return", "No", "OK"))
	End Sub

	<Fact>
	Public Sub W6_TheProgramCompletesItsFourAndWins()
		Using game As New Game(), boxes As New Boxes("Yes")
			' The player's stones on column 1 are two rows apart, so they never line up. The other
			' side gets four in a row at 5..8 on row 15, which the program completes after the
			' player's harmless move at 19,1.
			For i = 0 To 3
				game.Play(1, 1 + 2 * i)
				game.Play(5 + i, 15)
			Next
			game.MoveTo(19, 1)
			game.Key(Keys.Enter)
			Assert.Equal({"I won!" & vbCr & " New game?"}, boxes.Texts)
			Assert.Equal("1", game.Part("Lprog").Text)
			Assert.Equal("0", game.Part("Lplay").Text)
		End Using
	End Sub

	<Fact>
	Public Sub W7_WhenNoLineOfFiveIsOpenTheGameIsATie()
		Using game As New Game(), boxes As New Boxes("Yes")
			' Two columns of X, two of O, shifted by one each row: every line of five holds both.
			Dim cells = (From y In Enumerable.Range(1, 19) From x In Enumerable.Range(1, 19) Select x, y).ToLookup(Function(c) (c.x \ 2 + c.y) Mod 2)
			Dim xs = cells(0).ToList(), os = cells(1).ToList(), i = 0
			' Moves go on while TOTLIN stays above zero. After that, one more X stone at index i
			' must bring up the tie box.
			Do While CShort(game("TOTLIN")) > 0
				game.Play(xs(i).x, xs(i).y)
				game.Play(os(i).x, os(i).y)
				i += 1
			Loop
			game.MoveTo(xs(i).x, xs(i).y)
			game.Key(Keys.Enter)
			Assert.Equal({"Tie game!" & vbCr & " New game?"}, boxes.Texts)
			Assert.Equal(0, game.Stones)
		End Using
	End Sub

	<Fact>
	Public Sub W8_AutoplayPlaysBothSidesToTheEnd()
		Using game As New Game(), boxes As New Boxes("Yes")
			game.Key(Keys.A)
			' Autoplay must end in exactly one box, and either result is accepted.
			Assert.Single(boxes.Texts, Function(text) text = "I won!" & vbCr & " New game?" OrElse text = "Tie game!" & vbCr & " New game?")
			Assert.Equal(0, game.Stones)
		End Using
	End Sub

	<Fact>
	Public Sub W9_BossHidesTheGameWhileAskingToContinue_YesShowsItAgain()
		Using game As New Game(), boxes As New Boxes("Yes")
			Dim parts = {"pbPOLE", "Ltext", "Lprog", "Lplay", "Kurs"}.Select(AddressOf game.Part).ToList()
			Dim shown = True
			' Checked while the box is open, so no part may be visible then.
			boxes.Seen = Sub(text) shown = parts.Any(Function(part) part.Visible)
			game.Key(Keys.B)
			Assert.Equal({"Continue?"}, boxes.Texts)
			Assert.False(shown)
			Assert.True(parts.All(Function(part) part.Visible))
		End Using
	End Sub

	<Fact>
	Public Sub W9_NoEnds()
		' Answering No to the boss box ends the run with no credits box.
		Assert.Equal("Continue?" & vbLf & "exit=0", Game.RunChild("B", "No"))
	End Sub

	<Fact>
	Public Sub W10_QuitShowsTheCreditsAndEnds()
		Assert.Equal(Credits & vbLf & "exit=0", Game.RunChild("Q", "OK"))
	End Sub
End Class
