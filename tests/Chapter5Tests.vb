Public Class Chapter5Tests
    Inherits ChapterTests

    ''' <summary>Form51 and its sheets: the chapter rules are checked in Form51Tests.</summary>
    Public Sub New()
        MyBase.New(Function() _2年小テスト.My.MyProject.Forms.Form51, Function() _2年小テスト.My.MyProject.Forms.Form55,
                   Function() _2年小テスト.My.MyProject.Forms.Form52, Function() _2年小テスト.My.MyProject.Forms.Form53,
                   Function() _2年小テスト.My.MyProject.Forms.Form54, Function() _2年小テスト.My.MyProject.Forms.Form56,
                   Function() _2年小テスト.My.MyProject.Forms.Form57)
    End Sub

    Protected Overrides ReadOnly Property ShapeType As Integer = 1
    Protected Overrides ReadOnly Property Shape As New Text.RegularExpressions.Regex("^(?:[×÷]?\(?-?\d*[a-z^]+\)?\^?){3}$")
End Class
