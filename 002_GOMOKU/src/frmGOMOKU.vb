Option Strict Off
Option Explicit On
Friend Class frmGOMOKU
	''' <summary>
	''' Cell owner, 0 for empty or 1 and 2 for the sides; only indices 1 to 19 are played, so row
	''' and column 0 and 20 stay 0 and end the winning-run walk in MOVEXOD.
	''' </summary>
	Dim BOARD(20, 20) As Short
	''' <summary>
	''' Score of each cell for each side: the sum of WEIGHT(n+1) over every 5-cell segment through
	''' the cell that holds n of that side's stones and none of the opponent's.
	''' </summary>
	Dim VALUE(20, 20, 2) As Short
	''' <summary>
	''' Stone count of a side in the 5-cell segment that starts at (x, y) and runs in direction t (0
	''' right, 1 up-right, 2 up, 3 up-left).
	''' </summary>
	Dim LINP(3, 20, 20, 2) As Short
	Dim WEIGHT(6) As Short
	Dim WINLINE, IGROK, PLAYER, TOTLIN, ATFAC As Short
	Dim OPPON, PROGR, GAMEEND, IGT, LIP, NUM, SBX, COL, SBY As Short
	Dim LIO, TTT, KOD, YW, YT, DY, Y11, Y1, Y, X, X1, X11, DX, XT, XW As Short
	Dim MAX, T, D, J, I, C, L, K, VALU As Short
	''' <summary>
	''' Set after the bitmap changes so the next Paint assigns it to the picture box again.
	''' </summary>
	Dim FLAG As Boolean
	Dim S As String
	Dim KOLB As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
	Dim KOL As New System.Drawing.Pen(System.Drawing.Color.Black)
	Dim GRAF As System.Drawing.Graphics
	Dim POLE As Bitmap
	Private Sub frmGOMOKU_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		INICIAL()
	End Sub

	Private Sub frmGOMOKU_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Ltext.Visible = False
		Kurs.Visible = False
		Lprog.Visible = False
		Lplay.Visible = False
		pbPOLE.Visible = False
		S = "Designed by Example Software, 1985" & ControlChars.Cr
		S = S & "Modified by Sam Sample, Sampletown, 1999" & ControlChars.Cr
		S = S & "version 5, 13/05/23, size 26112"
		MsgBox(S)
		End
	End Sub

	Private Sub frmGOMOKU_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		KOD = eventArgs.KeyCode
		ANAKEY()
	End Sub

	Private Sub pbPOLE_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbPOLE.MouseDown
		KOD = 0
		If e.Button = Windows.Forms.MouseButtons.Right Then
			KOD = Keys.B
		End If
		If e.Button = Windows.Forms.MouseButtons.Left Then
			' Rows count from the bottom: with 16-pixel cells a click at pixel (40, 40) gives
			' column Int(2.5)+1 = 3 and row 19-2 = 17.
			YW = 19 - Int(e.Y / SBY)
			XW = Int(e.X / SBX) + 1
			If XW > 0 And XW < 20 And YW > 0 And YW < 20 Then
				X = XW
				Y = YW
				KOD = Keys.Enter
			End If
		End If
		ANAKEY()
	End Sub

	Private Sub pbPOLE_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbPOLE.Paint
		If FLAG Then
			pbPOLE.Image = POLE
			FLAG = False
		End If
	End Sub

	Private Sub ANAKEY()
		Select Case KOD
			Case Keys.NumPad8, Keys.Up
				Y = Y + 1
			Case Keys.NumPad2, Keys.Down
				Y = Y - 1
			Case Keys.NumPad4, Keys.Left
				X = X - 1
			Case Keys.NumPad6, Keys.Right
				X = X + 1
			Case Keys.NumPad7, Keys.Home
				X = X - 1
				Y = Y + 1
			Case Keys.NumPad3, Keys.PageDown
				X = X + 1
				Y = Y - 1
			Case Keys.NumPad9, Keys.PageUp
				X = X + 1
				Y = Y + 1
			Case Keys.NumPad1, Keys.End
				X = X - 1
				Y = Y - 1
			Case Keys.Enter, Keys.Space
				' A stone is placed only on an empty cell; after the human's move the program
				' answers unless the game has ended.
				If BOARD(X, Y) = 0 Then
					MOVEXOD()
					If Not GAMEEND = 0 Then
						IGROK = IGROK + 1
						S = "Congratulations, You won!" & ControlChars.Cr
						MESSAG()
					Else
						PRGMAK()
					End If
				End If
			Case Keys.A
				AUTOPLAY()
			Case Keys.B
				BOSS()
			Case Keys.Q
				Me.Close()
		End Select
		' The cursor wraps, so moving left from column 1 lands on column 19.
		If X < 1 Then
			X = 19
		ElseIf X > 19 Then
			X = 1
		End If
		If Y < 1 Then
			Y = 19
		ElseIf Y > 19 Then
			Y = 1
		End If
		POZA()
	End Sub

	''' <summary>
	''' GAMEEND is not reset by NEWGAME, so the loop stops after the first finished game.
	''' </summary>
	Private Sub AUTOPLAY()
		Do
			PRGMAK()
		Loop While Not GAMEEND
	End Sub

	Private Sub BOSS()
		Ltext.Visible = False
		Kurs.Visible = False
		Lprog.Visible = False
		Lplay.Visible = False
		pbPOLE.Visible = False
		I = MsgBox("Continue?", MsgBoxStyle.YesNo, "")
		If I = MsgBoxResult.No Then
			End
		End If
		Ltext.Visible = True
		Kurs.Visible = True
		Lprog.Visible = True
		Lplay.Visible = True
		pbPOLE.Visible = True
	End Sub

	Private Sub DRAMOV(ByRef XX As Integer, ByRef YY As Integer)
		' Cell centre in pixels: cell (3, 17) with 16-pixel cells gives XT = 48-8 = 40 and YT =
		' 3*16-8 = 40, matching the mouse mapping; IGT 1 draws a cross, 2 a circle, 0 nothing.
		XT = XX * SBX - SBX \ 2
		YT = (20 - YY) * SBY - SBY \ 2
		XW = SBX \ 2 - 3
		YW = SBY \ 2 - 3
		Dim OLDCOLOR As Integer = QBColor(COL)
		KOL.Width = 2
		' QBColor packs blue, green and red bytes from high to low, so they are split out for
		' FromArgb.
		KOL.Color = Color.FromArgb(OLDCOLOR Mod &H100, (OLDCOLOR \ &H100) Mod &H100, OLDCOLOR \ &H10000)

		If IGT = 1 Then
			GRAF.DrawLine(KOL, XT - XW, YT - YW, XT + XW, YT + YW)
			GRAF.DrawLine(KOL, XT - XW, YT + YW, XT + XW, YT - YW)
		ElseIf IGT = 2 Then
			GRAF.DrawEllipse(KOL, XT - SBX \ 2 + 2, YT - SBY \ 2 + 2, SBX - 4, SBY - 4)
		End If
	End Sub

	Private Sub INICIAL()
		POLE = New Bitmap(pbPOLE.Width, pbPOLE.Height)
		GRAF = Graphics.FromImage(POLE)
		S = S & vbLf & "<Q>uit     (Exit the program)"
		S = S & vbLf & "<B>oss     (Chief goes)"
		S = S & vbLf & "<A>utoplay (Program plays alone)"
		S = S & vbLf
		S = S & vbLf & "Press <Enter> or <Space>"
		S = S & vbLf & "       to make your move."
		S = S & vbLf
		S = S & vbLf & "Use the keypad keys to move"
		S = S & vbLf & "the cursor:"
		S = S & vbLf
		S = S & vbLf & "         7   8   9"
		S = S & vbLf
		S = S & vbLf & "         4       6"
		S = S & vbLf
		S = S & vbLf & "         1   2   3"
		S = S & vbLf
		S = S & vbLf & "Pressing of a button equivalent:"
		S = S & vbLf & "    left - <Enter>, right -<B>"
		S = S & vbLf
		S = S & vbLf & "       Program  :  Player"
		S = S & vbLf
		Ltext.Text = S
		SBX = 16
		SBY = 16
		COL = 12
		FLAG = False
		' Indexed by stone count plus one; WEIGHT(6) lets a count of 5 be indexed, and the first
		' stone in an open segment adds 4 to each of its cells.
		WEIGHT(0) = 0
		WEIGHT(1) = 0
		WEIGHT(2) = 4
		WEIGHT(3) = 20
		WEIGHT(4) = 100
		WEIGHT(5) = 500
		WEIGHT(6) = 0
		Lprog.Visible = True
		Lplay.Visible = True
		Kurs.Parent = pbPOLE
		Kurs.BringToFront()
		Randomize()
		NEWGAME()
	End Sub

	Private Sub MESSAG()
		Kurs.Visible = False
		I = MsgBox(S & " New game?", MsgBoxStyle.YesNo)
		If I = MsgBoxResult.No Then
			Me.Close()
		Else
			NEWGAME()
		End If
	End Sub

	Private Sub MOVEXOD()
		WINLINE = 0
		' Players are 1 and 2, so 3 minus one gives the other.
		OPPON = 3 - PLAYER
		GAMEEND = 0
		T = 0
		Do
			K = 0
			Do
				' For each direction T, K walks back over the five segments that contain (X, Y);
				' for T = 3 the start lies to the right and the segment runs up-left.
				X1 = X + Math.Sign(T - 2) * K
				Y1 = Y - Math.Sign(T) * K
				Select Case T
					Case 0
						' Start bounds keep each 5-cell segment inside columns and rows 1 to 19.
						TTT = X1 > 0 And X1 < 16
					Case 1
						TTT = X1 > 0 And X1 < 16 And (Y1 > 0 And Y1 < 16)
					Case 2
						TTT = Y1 > 0 And Y1 < 16
					Case 3
						TTT = X1 > 4 And X1 < 20 And (Y1 > 0 And Y1 < 16)
				End Select

				If TTT Then
					NUM = LINP(T, X1, Y1, PLAYER)
					NUM = NUM + 1
					' TOTLIN falls by one the first time a side enters a segment.
					If NUM = 1 Then
						TOTLIN = TOTLIN - 1
					ElseIf NUM = 5 Then
						GAMEEND = True
					End If
					LINP(T, X1, Y1, PLAYER) = NUM

					If GAMEEND And WINLINE = 0 Then WINLINE = T + 1

					LIP = LINP(T, X1, Y1, PLAYER)
					LIO = LINP(T, X1, Y1, OPPON)
					L = 0
					Do
						X11 = X1 - Math.Sign(T - 2) * L
						Y11 = Y1 + Math.Sign(T) * L
						' Open segment: the mover's cells gain the step between weights, e.g. a
						' third stone adds WEIGHT(4)-WEIGHT(3) = 80; if instead the mover has just
						' blocked an opponent segment, the opponent loses that segment's full
						' contribution.
						If LIO = 0 Then
							VALUE(X11, Y11, PLAYER) = VALUE(X11, Y11, PLAYER) + WEIGHT(LIP + 1) - WEIGHT(LIP)
						ElseIf LIP = 1 Then
							VALUE(X11, Y11, OPPON) = VALUE(X11, Y11, OPPON) - WEIGHT(LIO + 1)
						End If
						L = L + 1
					Loop Until L > 4
				End If
				K = K + 1
			Loop Until K > 4
			T = T + 1
		Loop Until T > 3
		BOARD(X, Y) = PLAYER
		IGT = PLAYER
		COL = 12 - PLAYER
		If Not GAMEEND = 0 Then
			Select Case WINLINE
				Case 1
					DX = 1
					DY = 0
				Case 2
					DX = 1
					DY = 1
				Case 3
					DX = 0
					DY = 1
				Case 4
					DX = -1
					DY = 1
			End Select
			COL = 12
			' Walks to the far end of the winning run, then draws five stones back along it in
			' colour 12.
			While Not BOARD(X + DX, Y + DY) = 0 And BOARD(X + DX, Y + DY) = PLAYER
				X = X + DX
				Y = Y + DY
			End While

			For I = 1 To 5
				DRAMOV(X, Y)
				X = X - DX
				Y = Y - DY
			Next
		Else
			DRAMOV(X, Y)
			PLAYER = OPPON
			POZA()
		End If
		FLAG = True
		pbPOLE.Invalidate()
	End Sub

	Private Sub NEWGAME()
		KOL.Width = 1
		KOLB.Color = System.Drawing.Color.Black
		GRAF.FillRectangle(KOLB, 0, 0, pbPOLE.Width, pbPOLE.Height)
		For I = 1 To 19
			For J = 1 To 19
				BOARD(I, J) = 0
				For C = 1 To 2
					VALUE(I, J, C) = 0
					For D = 0 To 3
						LINP(D, I, J, C) = 0
					Next
				Next
			Next
		Next
		PLAYER = 1
		' There are 285 horizontal, 285 vertical and 2×225 diagonal segments, 1020 in all, times
		' two sides; at zero every segment holds stones of both sides and PRGMAK declares a tie.
		TOTLIN = 2040
		X = 10
		Y = X
		' Each two human wins raise the program's weight on its own attack by 1/16, capped at 15.
		ATFAC = IGROK \ 2
		If ATFAC > 15 Then ATFAC = 15
		Kurs.Visible = True
		POZA()
		RIBOARD()
		FLAG = True
		pbPOLE.Invalidate()
	End Sub

	Private Sub POZA()
		Kurs.Left = (X - 1) * SBX + 1
		Kurs.Top = (19 - Y) * SBY + 1
	End Sub

	Private Sub PRGMAK()
		If TOTLIN <= 0 Then
			S = "Tie game!" & ControlChars.Cr
			GAMEEND = True
			MESSAG()
			Exit Sub
		End If
		OPPON = 3 - PLAYER
		MAX = -32767
		X = 10
		Y = 10
		' On an empty board every score rounds to at most 4, so none beats 4 and the centre is
		' played.
		If BOARD(X, Y) = 0 Then
			MAX = 4
		End If

		For I = 1 To 19
			For J = 1 To 19
				If BOARD(I, J) = 0 Then
					' Own score is scaled by (16+ATFAC)/16, e.g. 80 with ATFAC 4 becomes 100, then
					' the opponent's score and up to 4 random points are added.
					VALU = VALUE(I, J, PLAYER) * (16 + ATFAC) \ 16 + VALUE(I, J, OPPON) + Rnd(1) * 4
					If VALU > MAX Then
						X = I
						Y = J
						MAX = VALU
					End If
				End If
			Next
		Next
		MOVEXOD()
		If Not GAMEEND = 0 Then
			PROGR = PROGR + 1
			S = "I won!" & ControlChars.Cr
			MESSAG()
		End If
	End Sub

	Private Sub RIBOARD()
		' Str puts a leading space before positive numbers, which Mid removes.
		Lprog.Text = Mid(Str(PROGR), 2)
		Lplay.Text = Mid(Str(IGROK), 2)
		KOL.Color = System.Drawing.Color.FromArgb(128, 128, 128)
		KOL.Width = 1
		KOLB.Color = System.Drawing.Color.White
		For I = 0 To 19
			GRAF.DrawLine(KOL, 0, I * SBY, 19 * SBX, I * SBY)
			GRAF.DrawLine(KOL, I * SBX, 0, I * SBX, 19 * SBY)
		Next
		For I = 1 To 19
			For J = 1 To 19
				' Empty cells give IGT 0, which draws nothing.
				IGT = BOARD(I, J)
				COL = 12 - IGT
				DRAMOV(I, J)
			Next
		Next
	End Sub
End Class
