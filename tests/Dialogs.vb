Imports System.Collections.Generic

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers each window that opens while it is alive, so no message box or dialog stays open: an
''' answer that is a String clicks the button with that text (or closes the window), an
''' Action(Of Form) does what it says. The captions of the windows are kept in Seen.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Public ReadOnly Seen As New List(Of String)
    Private ReadOnly Answers As Queue(Of Object)
    Private ReadOnly Before As New List(Of Form)
    Private WithEvents Tick As New Timer With {.Interval = 50}

    Public Sub New(ParamArray answers() As Object)
        Me.Answers = New Queue(Of Object)(answers)
        For Each f As Form In Application.OpenForms
            Before.Add(f)
        Next
        Tick.Start()
    End Sub

    Private Sub Tick_Tick(sender As Object, e As EventArgs) Handles Tick.Tick
        For Each f As Form In Application.OpenForms
            If Before.Contains(f) OrElse Not f.Visible Then Continue For
            Before.Add(f)
            Seen.Add(f.Text)
            Dim answer As Object = If(Answers.Count > 0, Answers.Dequeue(), "")
            ' Answered after this tick returns, so a window that the answer opens is answered too.
            Dim window As Form = f
            If TypeOf answer Is Action(Of Form) Then
                f.BeginInvoke(New MethodInvoker(Sub() CType(answer, Action(Of Form))(window)))
            Else
                Dim b As Button = Find(Of Button)(f, CStr(answer))
                If b Is Nothing Then f.BeginInvoke(New MethodInvoker(AddressOf window.Close)) Else f.BeginInvoke(New MethodInvoker(AddressOf b.PerformClick))
            End If
            Exit For
        Next
    End Sub

    ''' <summary>The first control of type T on the form whose text is the given one.</summary>
    Public Shared Function Find(Of T As Control)(parent As Control, text As String) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T AndAlso c.Text = text Then Return CType(c, T)
            Dim inner As T = Find(Of T)(c, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>An answer for a file dialog: types the path as the file name and confirms.</summary>
    Public Shared Function Pick(file As String) As Action(Of Form)
        Return Sub(f)
                   Dim label As Label = Find(Of Label)(f, "File name:")
                   For Each c As Control In f.Controls
                       If TypeOf c Is ComboBox AndAlso Math.Abs(c.Top - label.Top) < 12 Then c.Text = file
                   Next
                   If Find(Of Button)(f, "Open") IsNot Nothing Then Find(Of Button)(f, "Open").PerformClick() Else Find(Of Button)(f, "Save").PerformClick()
               End Sub
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Tick.Stop()
        Tick.Dispose()
    End Sub
End Class
