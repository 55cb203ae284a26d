Public Class Chapter6Tests
    Inherits ChapterTests

    ''' <summary>Form61 and its sheets: the chapter rules are checked in Form61Tests.</summary>
    Public Sub New()
        MyBase.New(Function() _2年小テスト.My.MyProject.Forms.Form61, Function() _2年小テスト.My.MyProject.Forms.Form65,
                   Function() _2年小テスト.My.MyProject.Forms.Form62, Function() _2年小テスト.My.MyProject.Forms.Form63,
                   Function() _2年小テスト.My.MyProject.Forms.Form64, Function() _2年小テスト.My.MyProject.Forms.Form66,
                   Function() _2年小テスト.My.MyProject.Forms.Form67)
    End Sub

    Protected Overrides ReadOnly Property ShapeType As Integer = 1
    Protected Overrides ReadOnly Property Shape As New Text.RegularExpressions.Regex("^(?:[×÷]?\(?-?\d*[a-z^]+\)?\^?){3}$")
End Class
