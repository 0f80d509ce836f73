''' <summary>
''' Starts Form1 as the program does and drives its handlers on the test's thread: messages are
''' pumped while the worker runs, and every message box is closed as soon as it shows.
''' </summary>
Friend Module Ui

    Private Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>Caption and text of each message box closed, in order: "caption|text".</summary>
    Public ReadOnly Messages As New List(Of String)
    Private WithEvents Closer As Timer

    ''' <summary>My.Application as the program builds it, with the given start-up step run.</summary>
    Public Function Application(ByVal stepName As String) As MainUI.My.MyApplication
        Dim app As New MainUI.My.MyApplication()
        GetType(MainUI.My.MyApplication).GetMethod(stepName, Hidden).Invoke(app, Nothing)
        Return app
    End Function

    ''' <summary>The main form that My.Application creates, shown and loaded.</summary>
    Public Function Start() As Form1
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Messages.Clear()
        Closer = New Timer With {.Interval = 50}
        Closer.Start()
        Dim form As Form1 = GetType(MainUI.My.MyApplication).GetProperty("MainForm", Hidden).GetValue(Application("OnCreateMainForm"))
        form.Show()
        Return form
    End Function

    Private Sub Closer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Closer.Tick
        For Each box As Form In Windows.Forms.Application.OpenForms.Cast(Of Form).ToList()
            If box.GetType().Name = "MessageBoxForm" AndAlso box.Visible Then
                Messages.Add(box.Text & "|" & box.GetType().GetField("msgbox_text", Hidden).GetValue(box))
                box.Close()
            End If
        Next
    End Sub

    ''' <summary>Pumps messages until the condition holds, for a minute at most.</summary>
    Public Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim until As Date = Now.AddMinutes(1)
        While Not condition() AndAlso Now < until
            Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>Raises a control's event as a user's click does: "OnClick", "OnLinkClicked".</summary>
    Public Sub Raise(ByVal control As Control, ByVal onEvent As String, ByVal e As EventArgs)
        control.GetType().GetMethod(onEvent, Hidden).Invoke(control, {e})
    End Sub

    ''' <summary>A private field of the form.</summary>
    Public Function Field(ByVal form As Form1, ByVal name As String) As Object
        Return GetType(Form1).GetField(name, Hidden).GetValue(form)
    End Function

    Public Sub SetField(ByVal form As Form1, ByVal name As String, ByVal value As Object)
        GetType(Form1).GetField(name, Hidden).SetValue(form, value)
    End Sub

    Public Function Coordinates(ByVal markup As String) As List(Of Double())
        Return Regex.Matches(markup, "<coordinates>([^<]*)</coordinates>").Cast(Of Match) _
            .Select(Function(m) m.Groups(1).Value.Split({" "c}, StringSplitOptions.RemoveEmptyEntries) _
                .SelectMany(Function(t) t.Split(","c)).Select(Function(n) Double.Parse(n, CultureInfo.InvariantCulture)).ToArray()).ToList()
    End Function

    ''' <summary>Asserts that lon, lat at index i stand for the grid point x, y.</summary>
    Public Sub AssertGrid(ByVal c As Double(), ByVal i As Integer, ByVal x As Double, ByVal y As Double)
        Dim grid As New wg2gs.Classwg2gs()
        Assert.InRange(CDbl(grid.xegsa(c(i), c(i + 1))), x - 0.05, x + 0.05)
        Assert.InRange(CDbl(grid.yegsa(c(i), c(i + 1))), y - 0.05, y + 0.05)
    End Sub

    ''' <summary>A path in the temporary folder for a KML file not written yet.</summary>
    Public Function NewKmlPath() As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".kml")
    End Function

End Module
