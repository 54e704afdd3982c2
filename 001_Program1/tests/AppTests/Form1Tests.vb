Imports System.Diagnostics
Imports System.Windows.Forms
Imports program1
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Form1Tests
    ''' <summary>
    ''' Looks a control up by name among the form's top-level controls; the cast assumes the name
    ''' belongs to a TextBox.
    ''' </summary>
    Private Shared Function Box(f As Form1, name As String) As TextBox
        Return CType(f.Controls(name), TextBox)
    End Function

    ''' <summary>
    ''' Types an answer into the named box, presses Confirm through Button2_Click and returns the
    ''' verdict the form writes to TextBox8, such as "CORRECT. ".
    ''' </summary>
    Private Shared Function Confirm(f As Form1, boxName As String, text As String) As String
        Box(f, boxName).Text = text
        Handle(f, "Button2_Click")
        Return f.TextBox8.Text
    End Function

    <Fact>
    Public Sub V1_WindowOpensWithInstructionAndStudentNumberBox()
        ' OpenForm disposes the previously shown default instance, so each test starts from a
        ' fresh form with no leftover attempts or score.
        Dim f = OpenForm()
        Assert.Contains("4096", f.txtInstr.Text)
        Assert.Contains("student number", f.txtInstr.Text)
        Assert.True(f.txtStntNum.Visible)
        Assert.Equal("Enter HW System", f.Button1.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub V2_EnterShowsARandomProgramAndStartsTheCountdown()
        Dim f = OpenForm()
        ' The spaces around the number check that Button1_Click trims it before storing it in sn,
        ' as the last assertion confirms.
        f.txtStntNum.Text = " 123456 "
        Handle(f, "Button1_Click")
        Assert.InRange(CInt(GetField(f, "np")), 1, 15)
        Assert.True(f.TextBox4.Visible)
        Assert.NotEqual("", f.TextBox4.Text)
        Assert.False(f.txtInstr.Visible)
        Assert.Equal("Confirm", f.Button2.Text)
        Assert.Equal("5:00", f.Label17.Text)
        Assert.True(f.Timer1.Enabled)
        Assert.Equal("123456", GetField(f, "sn"))
        f.Close()
    End Sub

    <Fact>
    Public Sub V3_WrongBoxWarnsOnceThenCostsTheAttempt()
        ' For program 3 the error sits in TextBox3, so clicking it raises no dialog and leaves the
        ' box editable.
        Dim f = Enter(3)
        Assert.Empty(Handle(f, "TextBox3_MouseClick"))
        Assert.False(f.TextBox3.ReadOnly)
        ' On a fresh form, the first click on a wrong box only warns with Hint and costs nothing.
        ' The second wrong click ends the attempt: it hides the code, stops the timer and offers
        ' Next Program or Quit Now.
        f = Enter(3)
        Assert.Equal("Hint", Assert.Single(Handle(f, "TextBox1_MouseClick")))
        Assert.Equal(0.0, GetField(f, "attempts"))
        Assert.True(f.TextBox1.Visible)
        Assert.Equal("Hint", Assert.Single(Handle(f, "TextBox2_MouseClick")))
        Assert.Equal(1.0, GetField(f, "attempts"))
        Assert.False(f.TextBox1.Visible)
        Assert.Equal("Next Program", f.Button1.Text)
        Assert.Equal("Quit Now", f.Button2.Text)
        Assert.False(f.Timer1.Enabled)
    End Sub

    <Fact>
    Public Sub V3_AWrongClickAfterTheRightBoxCostsTheAttemptAtOnce()
        ' Once the right box has been clicked (TextBox4 for program 7), there is no warning left,
        ' and the first wrong click costs the attempt.
        Dim f = Enter(7)
        Assert.Empty(Handle(f, "TextBox4_MouseClick"))
        Assert.Equal("Hint", Assert.Single(Handle(f, "TextBox6_MouseClick")))
        Assert.Equal(1.0, GetField(f, "attempts"))
    End Sub

    <Fact>
    Public Sub V4_ConfirmShowsCorrectOrIncorrectWithTheAttemptCount()
        Dim f = Enter(7)
        Assert.Equal("CORRECT. ", Confirm(f, "TextBox4", "total = total + i"))
        Assert.Equal(1.0, GetField(f, "numCorrect"))
        Assert.False(f.Button1.Visible)
        f = Enter(7)
        ' After a wrong answer, the verdict reports the attempts used so far out of 5, hides the
        ' code and brings Next Program back.
        Assert.Equal("INCORRECT. 1 out of 5 attempts over. ", Confirm(f, "TextBox4", "total = i"))
        Assert.True(f.Button1.Visible)
        Assert.Equal("Next Program", f.Button1.Text)
        Assert.False(f.TextBox4.Visible)
    End Sub

    <Fact>
    Public Sub V5_CountdownReachingZeroCountsAsAFailedAttempt()
        Dim f = Enter(5)
        ' Forcing the label to 0:00 makes the next tick the expiry tick without waiting five
        ' minutes.
        f.Label17.Text = "0:00"
        Handle(f, "Timer1_Tick")
        Assert.False(f.Timer1.Enabled)
        Assert.Equal(1.0, GetField(f, "attempts"))
        Assert.Equal("Next Program", f.Button1.Text)
        Assert.False(f.TextBox6.Visible)
    End Sub

    <Fact>
    Public Sub V6_FifthAttemptShowsTheFinalScoreList()
        Dim f = Enter(7)
        ' attempts 3 plus this wrong answer makes 4, below the limit of 5, so no score list
        ' appears yet.
        SetField(f, "attempts", 3.0)
        Confirm(f, "TextBox4", "total = i")
        Assert.False(f.ListBox1.Visible)
        f = Enter(7)
        SetField(f, "attempts", 4.0)
        SetField(f, "numCorrect", 2.0)
        ' attempts 4 plus one makes 5, with 2 correct, so 2 / 5 × 100 gives 40/100. The security
        ' code 2 comes from student number 123456, since 246912 ends in 2.
        Confirm(f, "TextBox4", "total = i")
        Assert.True(f.ListBox1.Visible)
        Assert.Equal({"Total Attempts:       5", "Number Correct:       2", "",
                      "FINAL SCORE:     40/100", "SECURITY CODE:        2"}, f.ListBox1.Items.Cast(Of String)())
        Assert.False(f.Button1.Visible)
        Assert.Equal("Quit Now", f.Button2.Text)
    End Sub

    <Fact>
    Public Sub V6_ACorrectFifthAttemptCountsInTheFinalScore()
        Dim f = Enter(8)
        SetField(f, "attempts", 4.0)
        ' The fifth answer is right, so numCorrect becomes 1 before the score is computed: 1 / 5 ×
        ' 100 = 20/100.
        Assert.Equal("CORRECT. ", Confirm(f, "TextBox1", "1"))
        Assert.Equal("Number Correct:       1", f.ListBox1.Items(1))
        Assert.Equal("FINAL SCORE:     20/100", f.ListBox1.Items(3))
    End Sub

    <Fact>
    Public Sub V6_QuitNowShowsTheScoreThenEndsTheProgram()
        ' Quit Now calls End, which would stop the test host. The test assembly is therefore rerun
        ' as a child process with the argument quit, where QuitProbe presses the button after two
        ' attempts, one of them correct.
        Dim psi As New ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName,
            """" & New Uri(GetType(QuitProbe).Assembly.CodeBase).LocalPath & """ quit") With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Using p = Process.Start(psi)
            ' Reading all output before waiting keeps the child from blocking on a full output
            ' pipe. The absence of "not ended" shows that Button2_Click stopped the process before
            ' QuitProbe could print it.
            Dim output = p.StandardOutput.ReadToEnd()
            Assert.True(p.WaitForExit(60000))
            ' 1 correct out of 2 attempts gives 50/100.
            Assert.Contains("FINAL SCORE:     50/100", output)
            Assert.Contains("SECURITY CODE:        2", output)
            Assert.DoesNotContain("not ended", output)
        End Using
    End Sub

    ''' <summary>
    ''' Each row names the box that holds a program's error and an answer it accepts. Rows with
    ''' spaces, such as " 1 " or "i=i*2", show that answers are compared after trim_input strips the
    ''' spaces.
    ''' </summary>
    <Theory>
    <InlineData(1, "TextBox1", "0")>
    <InlineData(2, "TextBox2", "1")>
    <InlineData(3, "TextBox3", "<= 4096")>
    <InlineData(4, "TextBox2", "1")>
    <InlineData(5, "TextBox6", "i = i * 2")>
    <InlineData(6, "TextBox6", "i=i*2")>
    <InlineData(7, "TextBox4", "total += i")>
    <InlineData(8, "TextBox1", " 1 ")>
    <InlineData(9, "TextBox5", "i * 2")>
    <InlineData(10, "TextBox7", "total += 4096")>
    <InlineData(11, "TextBox1", "0")>
    <InlineData(12, "TextBox1", "0")>
    <InlineData(13, "TextBox3", "< 6")>
    <InlineData(14, "TextBox3", "<= 5")>
    <InlineData(15, "TextBox1", "3")>
    Public Sub EachProgramIsCheckedInTheBoxThatHoldsItsError(np As Integer, boxName As String, answer As String)
        Dim f = Enter(np)
        ' Clicking the right box must raise no Hint dialog before the answer is confirmed.
        Assert.Empty(Handle(f, boxName & "_MouseClick"))
        Assert.Equal("CORRECT. ", Confirm(f, boxName, answer))
    End Sub

    ''' <summary>
    ''' The rows mark where each checker draws the line. For program 3, a strict &lt; bound from
    ''' 4097 up to 8192 is accepted in these rows, while &lt;4096, &lt;8193, &lt;=5000 and a bare
    ''' number fail.
    ''' </summary>
    <Theory>
    <InlineData(7, "TextBox4", "total = total + i", True)>
    <InlineData(10, "TextBox7", "total = total + 4096", True)>
    <InlineData(10, "TextBox7", "total += 4095", False)>
    <InlineData(13, "TextBox3", "<= 5", True)>
    <InlineData(13, "TextBox3", "<= 6", False)>
    <InlineData(3, "TextBox3", "< 5000", True)>
    <InlineData(3, "TextBox3", "<4097", True)>
    <InlineData(3, "TextBox3", "<8192", True)>
    <InlineData(3, "TextBox3", "<8193", False)>
    <InlineData(3, "TextBox3", "<4096", False)>
    <InlineData(3, "TextBox3", "<=5000", False)>
    <InlineData(3, "TextBox3", "5000", False)>
    Public Sub AcceptedAnswers(np As Integer, boxName As String, answer As String, correct As Boolean)
        Assert.Equal(correct, Confirm(Enter(np), boxName, answer).StartsWith("CORRECT"))
    End Sub

    <Fact>
    Public Sub TrimInputDropsEverySpaceButKeepsTabs()
        Dim f As New Form1()
        ' Every space goes, including runs of them, while tabs stay; a string of spaces alone
        ' becomes empty.
        Assert.Equal("total=total+i", f.trim_input("  total = total +  i "))
        Assert.Equal("a" & vbTab & "b", f.trim_input("a " & vbTab & "b"))
        Assert.Equal("", f.trim_input("   "))
    End Sub

    <Theory>
    <InlineData("5:00", "4:59")>
    <InlineData("1:00", "0:59")>
    <InlineData("0:10", "0:09")>
    Public Sub CountdownStepsOneSecond(shown As String, nextShown As String)
        ' The label holds minutes:seconds, and each tick takes off one second, borrowing a minute
        ' at :00, so 1:00 becomes 0:59.
        Dim f = Enter(1)
        f.Label17.Text = shown
        Handle(f, "Timer1_Tick")
        Assert.Equal(nextShown, f.Label17.Text)
        ' A tick that does not reach 0:00 costs no attempt.
        Assert.Equal(0.0, GetField(f, "attempts"))
    End Sub

    <Theory>
    <InlineData("123456", "2")>
    <InlineData("987655", "0")>
    <InlineData("12ab", "4")>
    Public Sub SecurityCodeIsTheLastDigitOfTwiceTheStudentNumber(sn As String, code As String)
        ' The fifth wrong answer brings up the list, whose item 4 shows the code right-aligned in
        ' eight characters. For example, 987655 doubles to 1975310, which gives 0.
        Dim f = Enter(7, sn)
        SetField(f, "attempts", 4.0)
        Confirm(f, "TextBox4", "total = i")
        Assert.Equal("SECURITY CODE: " & code.PadLeft(8), f.ListBox1.Items(4))
    End Sub
End Class
