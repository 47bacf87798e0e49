Imports System.Reflection

''' <summary>
''' Answers each message box with its first button (Yes or OK), as a user would, or with its last (No or OK), and
''' keeps its text.
''' </summary>
Friend NotInheritable Class Answerer
    Implements IDisposable

    Friend ReadOnly Texts As New List(Of String)
    Friend ReadOnly Tick As New Timer With {.Interval = 100}       ' a test may leave its boxes open longer

    Friend Sub New(Optional last As Boolean = False)
        AddHandler Tick.Tick, Sub()
                                  For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToArray()
                                      Texts.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                      Dim b = f.Controls.OfType(Of Button)()
                                      Call If(last, b.Last(), b.First()).PerformClick()
                                  Next
                              End Sub
        Tick.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Tick.Dispose()
    End Sub

End Class
