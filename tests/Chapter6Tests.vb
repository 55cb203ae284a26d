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

    <Fact>
    Public Sub SheetsPrintInProportionAndDrawTheOverlineOfARootStartingANumerator()
        Chapter5Tests.AssertSheetsPrintInProportionAndDrawRoots(_2年小テスト.My.MyProject.Forms.Form61,
            {Function() _2年小テスト.My.MyProject.Forms.Form62, Function() _2年小テスト.My.MyProject.Forms.Form63,
             Function() _2年小テスト.My.MyProject.Forms.Form64, Function() _2年小テスト.My.MyProject.Forms.Form66,
             Function() _2年小テスト.My.MyProject.Forms.Form67})
    End Sub

    ''' <summary>A number box holding 11 digits or pasted text gets the 1～10 message and is emptied (Integer.Parse crashed).</summary>
    <Fact>
    Public Sub NumberBoxesRefuseNonNumbersWithTheRangeMessage()
        Dim f = Shown()
        For Each t In {({"Button13", "TextBox3", "99999999999"}), ({"Button13", "TextBox8", "x"}), ({"Button14", "TextBox6", "1.5"})}
            Dim box = Ctl(f, t(1)), kept = box.Text
            box.Text = t(2)
            Assert.Equal("1～10の数字を入力して下さい。", CatchMessage(Sub() Click(f, t(0))))
            Assert.Equal("", box.Text)
            box.Text = kept
        Next
    End Sub
End Class
