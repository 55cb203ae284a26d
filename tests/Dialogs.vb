Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
<Assembly: DataFolders>

''' <summary>
''' The save and load forms tell of a missing data folder in a modal box as soon as the pointer
''' rests on one of their lists, which a form opening under the pointer does. The folders are
''' made before each test so that no such box waits for a click.
''' </summary>
Public Class DataFolders
    Inherits Xunit.Sdk.BeforeAfterTestAttribute

    Public Overrides Sub Before(methodUnderTest As MethodInfo)
        For Each d In {"2Kmon", "2KRmon", "2Hmon", "2HRmon", "2RRmon", "A21mon", "A22mon"}
            Directory.CreateDirectory(Path.Combine("data", d))
        Next
    End Sub
End Class

''' <summary>
''' Runs code that shows a modal MessageBox, reads the message and closes the box, so that the
''' program's own message paths can be tested without a person clicking.
''' </summary>
Public Module Dialogs
    Public Function CatchMessage(action As Action, Optional answer As DialogResult = DialogResult.OK) As String
        Dim seen As String = Nothing
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If f.GetType().Name.Contains("MessageBox") Then
                        Dim fi = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        seen = If(fi IsNot Nothing, CStr(fi.GetValue(f)), f.Text)
                        f.DialogResult = answer
                        f.Close()
                    End If
                Next
            End Sub
        t.Start()
        Try
            action()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return seen
    End Function
End Module
