Imports System.Reflection
Imports System.Text.RegularExpressions

''' <summary>Does the client's part for a test: a fresh session on the sample data with its own
''' output folder, the selection, and a WinForms timer that answers the modal windows a job opens.</summary>
Public Class TestHost
    Implements IDisposable
    Public ReadOnly Output As String = Path.Combine(Path.GetTempPath(), "cylato-tests", Guid.NewGuid().ToString("N"))
    ''' <summary>The text of each message box the job showed.</summary>
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly mAnswers As New Queue(Of Object)
    Private ReadOnly mTimer As New Timer With {.Interval = 20}

    Public Sub New()
        Environment.SetEnvironmentVariable("CIMERA_OUTPUT", Output)
        gzSession = New CimeraSession()
        AddHandler mTimer.Tick, AddressOf AnswerModalWindows
        mTimer.Start()
    End Sub

    ''' <summary>Answers for the next modal windows, in order: a string fills an input box and
    ''' presses OK, Nothing presses Cancel, an Action(Of Form) does what it says.</summary>
    Public Sub Answers(ByVal ParamArray values() As Object)
        For Each value As Object In If(values, {Nothing})
            mAnswers.Enqueue(value)
        Next
    End Sub

    Private Sub AnswerModalWindows(ByVal sender As Object, ByVal e As EventArgs)
        For Each window As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
            If window.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(window.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(window)))
                window.AcceptButton.PerformClick()
            ElseIf mAnswers.Count > 0 Then
                Dim answer As Object = mAnswers.Dequeue()
                If TypeOf answer Is Action(Of Form) Then
                    DirectCast(answer, Action(Of Form))(window)
                ElseIf answer Is Nothing Then
                    window.CancelButton.PerformClick()
                Else
                    window.Controls.OfType(Of TextBox)().First().Text = CStr(answer)
                    window.AcceptButton.PerformClick()
                End If
            End If
        Next
    End Sub

    Public Function Selection(ByVal ParamArray ids() As String) As CimeraObjects
        Dim selected As New CimeraObjects
        For Each id As String In ids
            selected.Add(gzSession.Cache.GetCimeraObject(id))
        Next
        Return selected
    End Function

    Public Function Item(ByVal id As String) As CIObject
        Return gzSession.Cache.GetCimeraObject(id)
    End Function

    ''' <summary>The open windows of one kind.</summary>
    Public Function Windows(Of T As Form)() As List(Of T)
        Return Application.OpenForms.OfType(Of T)().ToList()
    End Function

    ''' <summary>The table the one open grid window shows.</summary>
    Public Function Grid() As DataTable
        Return DirectCast(Windows(Of Form_Grid)().Single().Controls.OfType(Of DataGridView)().Single().DataSource, DataTable)
    End Function

    ''' <summary>The files the job wrote into a folder of the output folder.</summary>
    Public Function Files(ByVal folder As String) As String()
        Dim full As String = Path.Combine(Output, folder)
        Return If(Directory.Exists(full), Directory.GetFiles(full), New String() {})
    End Function

    ''' <summary>The table rows (and the text after a table) of the one HTML report written, as written.</summary>
    Public Function ReportRows() As List(Of String)
        Return Regex.Split(File.ReadAllText(Files("Reports").Single()), "<TR|</TABLE>", RegexOptions.IgnoreCase).Skip(1).ToList()
    End Function

    ''' <summary>The table rows of the one HTML report written, tags left out.</summary>
    Public Function ReportLines() As List(Of String)
        Return ReportRows().Select(Function(row) Regex.Replace(Regex.Replace(row, "<[^>]*>|^[^>]*>", " "), "\s+", " ").Trim()).Where(Function(row) row <> "").ToList()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Dispose()
        For Each window As Form In Application.OpenForms.Cast(Of Form)().ToList()
            window.Close()
        Next
    End Sub
End Class
