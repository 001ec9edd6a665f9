<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Answers each message box that opens on this thread with the next answer (OK once
''' they run out), after keeping its text and calling Seen.</summary>
Friend NotInheritable Class Boxes
	Implements IDisposable
	Public ReadOnly Texts As New List(Of String)
	Public Seen As Action(Of String) = Sub(text)
	                                   End Sub
	Private ReadOnly answers As Queue(Of String)
	Private ReadOnly timer As New Timer With {.Interval = 50}

	Public Sub New(ParamArray answers As String())
		Me.answers = New Queue(Of String)(answers)
		AddHandler timer.Tick, AddressOf Answer
		timer.Start()
	End Sub

	Private Sub Answer(sender As Object, e As EventArgs)
		For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.DialogResult = DialogResult.None).ToList()
			Dim text = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
			Texts.Add(text)
			Seen(text)
			box.DialogResult = CType([Enum].Parse(GetType(DialogResult), If(answers.Count > 0, answers.Dequeue(), "OK")), DialogResult)
		Next
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		timer.Dispose()
	End Sub
End Class

''' <summary>frmGOMOKU as the program makes it and shows it, its private parts reached by reflection.</summary>
Friend NotInheritable Class Game
	Implements IDisposable
	Private Const Members As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
	Public ReadOnly Form As Form

	Public Sub New(Optional form As Form = Nothing)
		If form Is Nothing Then
			form = CType(Activator.CreateInstance(Type.GetType("GOMOKU.frmGOMOKU, GOMOKU", True)), Form)
			form.Show()
		End If
		Me.Form = form
	End Sub

	Default Public Property Field(name As String) As Object
		Get
			Return Form.GetType().GetField(name, Members).GetValue(Form)
		End Get
		Set(value As Object)
			Dim info = Form.GetType().GetField(name, Members)
			info.SetValue(Form, Convert.ChangeType(value, info.FieldType))
		End Set
	End Property

	Public ReadOnly Property At As String
		Get
			Return Me("X") & "," & Me("Y")
		End Get
	End Property

	Public ReadOnly Property Board As Short(,)
		Get
			Return CType(Me("BOARD"), Short(,))
		End Get
	End Property

	Public ReadOnly Property Stones As Integer
		Get
			Return Board.Cast(Of Short)().Count(Function(cell) cell <> 0)
		End Get
	End Property

	Public Function Part(name As String) As Control
		Return Form.Controls.Find(name, True)(0)
	End Function

	''' <summary>The colours drawn inside the cell x,y of the board picture.</summary>
	Public Function Colours(x As Integer, y As Integer) As List(Of Integer)
		Dim picture = CType(Me("POLE"), Bitmap)
		Return (From i In Enumerable.Range((x - 1) * 16 + 1, 15), j In Enumerable.Range((19 - y) * 16 + 1, 15)
		        Select picture.GetPixel(i, j).ToArgb()).Distinct().ToList()
	End Function

	Public Sub [Call](method As String)
		Form.GetType().GetMethod(method, Members).Invoke(Form, Nothing)
	End Sub

	Public Sub Key(code As Keys)
		GetType(Control).GetMethod("OnKeyDown", Members).Invoke(Form, {New KeyEventArgs(code)})
	End Sub

	Public Sub Click(button As MouseButtons, x As Integer, y As Integer)
		GetType(Control).GetMethod("OnMouseDown", Members).Invoke(Part("pbPOLE"), {New MouseEventArgs(button, 1, x, y, 0)})
	End Sub

	Public Sub MoveTo(x As Integer, y As Integer)
		Me("X") = x
		Me("Y") = y
	End Sub

	''' <summary>The current player's stone on x,y through MOVEXOD, which hands the turn on.</summary>
	Public Sub Play(x As Integer, y As Integer)
		MoveTo(x, y)
		[Call]("MOVEXOD")
	End Sub

	''' <summary>Runs the built game as a child process through Harness; gives the texts of its
	''' message boxes and its exit code.</summary>
	Public Shared Function RunChild(steps As String, ParamArray answers As String()) As String
		Dim log = Path.GetTempFileName()
		Dim exe = New Uri(GetType(Game).Assembly.CodeBase).LocalPath
		Using child = Process.Start(New ProcessStartInfo("mono", $"""{exe}"" ""{log}"" ""{steps}"" {String.Join(" ", answers)}") With {.UseShellExecute = False})
			If Not child.WaitForExit(60000) Then child.Kill() : child.WaitForExit()
			Return File.ReadAllText(log) & "exit=" & child.ExitCode
		End Using
	End Function

	Public Sub Dispose() Implements IDisposable.Dispose
		Form.Dispose()
	End Sub
End Class

Module Harness
	''' <summary>Runs the game's own Main in this process for Game.RunChild. Once the form is up it
	''' takes the steps in args(1): x,y plays a stone through MOVEXOD, any other word is a key. Each
	''' message box's text is added to the file args(0), and the box is answered by the next of args(2..).</summary>
	Sub Main(args As String())
		Dim boxes As New Boxes(args.Skip(2).ToArray()) With {.Seen = Sub(text) File.AppendAllText(args(0), text & vbLf)}
		Dim start As New Timer With {.Interval = 50}
		AddHandler start.Tick, Sub()
			                       If Application.OpenForms.Count = 0 Then Return
			                       start.Stop()
			                       Dim game As New Game(Application.OpenForms(0))
			                       For Each [step] In args(1).Split(" "c)
				                       Dim cell = [step].Split(","c)
				                       If cell.Length = 2 Then game.Play(CInt(cell(0)), CInt(cell(1))) Else game.Key(CType([Enum].Parse(GetType(Keys), [step]), Keys))
			                       Next
		                       End Sub
		start.Start()
		Assembly.Load("GOMOKU").EntryPoint.Invoke(Nothing, {New String() {}})
	End Sub
End Module
