Imports System.Windows.Forms
Imports Xunit

' The dialogs and message boxes share one screen, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers each form that opens during a test, as a person would: with the next of Answers, or by
''' closing it when none is left. Titles lists the forms in the order they opened.
''' </summary>
Public MustInherit Class Answering
    Implements IDisposable

    Protected ReadOnly Answers As New Queue(Of Action(Of Form))
    Protected ReadOnly Titles As New List(Of String)
    Private ReadOnly answered As New List(Of Form)
    Private ReadOnly watch As New Timer With {.Interval = 50}

    Protected Sub New()
        AddHandler watch.Tick, AddressOf AnswerOpenForm
        watch.Start()
    End Sub

    Private Sub AnswerOpenForm(ByVal sender As Object, ByVal e As EventArgs)
        For Each form As Form In Application.OpenForms
            If form.Visible AndAlso Not answered.Contains(form) Then
                answered.Add(form)
                Titles.Add(form.Text)
                If Answers.Count > 0 Then
                    Answers.Dequeue()(form)
                Else
                    form.Close()
                End If
                Return
            End If
        Next
    End Sub

    Protected Shared Function Find(ByVal form As Form, ByVal name As String) As Control
        Return form.Controls.Find(name, True)(0)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        watch.Dispose()
    End Sub
End Class
