' Runs a timed debugging quiz on a Windows form. Button1_Click picks one of several short looping
' programs, and display_program writes its lines into seven read-only boxes. The student clicks
' the box they think holds the fault, edits it and presses Button2, which grades that one box as
' an exact string after trim_input strips spaces. The class-level counters np, nt, attempts,
' numCorrect and score are shared by every handler. Each path that ends an attempt (grading, a
' second wrong-box click, or the countdown passing 0:00) raises attempts, relabels Button2 "Quit
' Now", calls screen_disappear and offers "Next Program" only while attempts stays below
' attemptsMax, otherwise listing the final score.
Namespace program1
Public Class Form1
#Region "class variables"
    ''' <summary>
    ''' Student number with spaces removed, read each time a program starts; only its leading digits
    ''' feed the security code in display_fnl_score.
    ''' </summary>
    Dim sn As String = ""
    ''' <summary>
    ''' Number of the program on screen, set in Button1_Click. display_program, the grading Select
    ''' in Button2_Click and each MouseClick handler all branch on it, so their case numbers must
    ''' stay in step.
    ''' </summary>
    Dim np As Integer
    ''' <summary>
    ''' Box clicks since the current program started, reset to 0 in Button1_Click. A click on a box
    ''' other than the faulty one warns while this is 0 and ends the attempt once it is 1 or more.
    ''' </summary>
    Dim nt As Integer = 0
    ''' <summary>
    ''' Starts at 16 and drops by one for each attempt lost to a wrong answer, a second wrong-box
    ''' click or a timeout; correct answers leave it unchanged.
    ''' </summary>
    Dim score As Integer = 16
    ''' <summary>
    ''' Attempts used, held as a Double so the final-score division gives fractions; every path that
    ''' calls display_fnl_score has first raised it to at least 1.
    ''' </summary>
    Dim attempts As Double
    ''' <summary>
    ''' Once attempts reaches this, no Next Program is offered and the score list is shown instead.
    ''' </summary>
    Dim attemptsMax As Integer = 5
    ''' <summary>
    ''' Count of correctly graded answers, the numerator of the final percentage.
    ''' </summary>
    Dim numCorrect As Double = 0.0

#End Region

#Region "Default button behaviors"
    ''' <summary>
    ''' Acts as Confirm or Quit depending on its caption: Button1_Click sets "Confirm", and every
    ''' attempt-ending path sets "Quit Now".
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' In case 3 this holds the index of "<" in the answer, not a dialog result.
        Dim response As Integer
        Dim buff As String = ""
        Dim numAction As String = ""
        ' The countdown stops on either caption, so a timeout cannot take another attempt after
        ' grading or while the quit message is open.
        Timer1.Enabled = False
        'This is the button to close the program or to confirm their choices
        If Button2.Text = "Quit Now" Then
            ' With no attempts there is no score to list, since the percentage divides by
            ' attempts, so the application simply ends.
            If attempts > 0 Then
                display_fnl_score()
                ' End terminates the process as soon as OK is pressed, so the score list exists
                ' only until then.
                MsgBox("Make sure you save your results using 'Prnt Scrn' on the keyboard. Then hit 'OK'.", MsgBoxStyle.OkOnly, "Warning!")
                End
            Else
                End
            End If
        Else
            ' Grading uses up an attempt whether the answer is right or wrong.
            attempts = attempts + 1
            ' All answer boxes are locked so the text cannot change once graded; TextBox8 becomes
            ' the feedback line.
            TextBox1.ReadOnly = True
            TextBox2.ReadOnly = True
            TextBox3.ReadOnly = True
            TextBox4.ReadOnly = True
            TextBox5.ReadOnly = True
            TextBox6.ReadOnly = True
            TextBox7.ReadOnly = True
            TextBox8.Visible = True

            ' Next Program is offered only while attempts remain; a correct answer below hides it
            ' again.
            If attempts < attemptsMax Then
                Button1.Visible = True
                Button1.Text = "Next Program"
            End If

            ' From here a Button2 press quits instead of grading this program a second time.
            Button2.Text = "Quit Now"

            screen_disappear()

            ' Each case reads only the box holding np's fault and compares its space-stripped text
            ' with the accepted strings; edits to any other box do not affect the grade. For
            ' example, program 1 shows "1" in TextBox1 and only "0" there is accepted.
            Select Case np
                Case 1
                    'replace text box input spaces
                    buff = trim_input(TextBox1.Text)

                    If buff = "0" Then
                        numCorrect = numCorrect + 1
                        TextBox8.Text = "CORRECT. "
                        ' A correct answer hides Next Program, leaving only Quit Now, so no
                        ' further program is started after a success.
                        Button1.Visible = False
                    Else
                        ' A wrong answer costs a point; the feedback shows attempts so far against
                        ' attemptsMax, for example "INCORRECT. 2 out of 5 attempts over. ".
                        score = score - 1
                        TextBox8.Text = "INCORRECT. " & attempts & " out of " & attemptsMax & " attempts over. "
                    End If

                Case 2
                    'replace text box input spaces
                    buff = trim_input(TextBox2.Text)

                    ' Program 2 shows 0 in TextBox2; only 1 is accepted there.
                    If buff = "1" Then
                        numCorrect = numCorrect + 1
                        TextBox8.Text = "CORRECT. "
                        Button1.Visible = False
                    Else
                        score = score - 1
                        TextBox8.Text = "INCORRECT. " & attempts & " out of " & attemptsMax & " attempts over. "
                    End If


                Case 3
                    'replace text box input spaces
                    buff = trim_input(TextBox3.Text)

                    ' Program 3 shows "< 4096"; the exact text "<=4096" is accepted here and other
                    ' bounds are tested below.
                    If buff = "<=4096" Then
                        numCorrect = numCorrect + 1
                        TextBox8.Text = "CORRECT. "
                        Button1.Visible = False
                    Else
                        ' response is the position of the first "<" and numAction the text after
                        ' it; for "<5000" these are 0 and "5000".
                        response = buff.IndexOf("<")
                        numAction = buff.Substring(response + 1, buff.Length - response - 1)

                        ' Any strict bound above 4096 and up to 8192 is also accepted, because i
                        ' doubles from 4096 straight to 8192; "<5000" adds 4096 and then stops.
                        ' The "<" must be the first character. With no "<", IndexOf gives -1 and
                        ' the prefix test compares "" with "<" and fails. Val reads only leading
                        ' digits, so "<=5000" leaves numAction "=5000", which reads as 0 and is
                        ' rejected.
                        If Val(numAction) <= 8192 And Val(numAction) >= 4097 And buff.Substring(0, response + 1) = "<" Then
                            numCorrect = numCorrect + 1
                            TextBox8.Text = "CORRECT. "
                            Button1.Visible = False
                        Else
                            score = score - 1
                            TextBox8.Text = "INCORRECT. " & attempts & " out of " & attemptsMax & " attempts over. "
                        End If
                    End If

                Case 4
                    'replace text box input spaces
                    buff = trim_input(TextBox2.Text)

                    If buff = "1" Then
                        numCorrect = numCorrect + 1
                        TextBox8.Text = "CORRECT. "
                        Button1.Visible = False
                    Else
                        score = score - 1
                        TextBox8.Text = "INCORRECT. " & attempts & " out of " & attemptsMax & " attempts over. "
                    End If


                Case 5
                    'replace text box input spaces
                    buff = trim_input(TextBox6.Text)

                    ' Programs 5 and 6 show a wrong step in TextBox6 ("i = i + 2" and "i = i +
                    ' 1"); both accept only this exact form, so "i=2*i" is marked wrong.
                    If buff = "i=i*2" Then
                        numCorrect = numCorrect + 1
                        TextBox8.Text = "CORRECT. "
                        Button1.Visible = False
                    Else
                        score = score - 1
                        TextBox8.Text = "INCORRECT. " & attempts & " out of " & attemptsMax & " attempts over. "
                    End If

                Case 6
                    'replace text box input spaces
                    buff = trim_input(TextBox6.Text)

                    If buff = "i=i*2" Then
                        numCorrect = numCorrect + 1
                        TextBox8.Text = "CORRECT. "
                        Button1.Visible = False
                    Else
                        score = score - 1
                        TextBox8.Text = "INCORRECT. " & attempts & " out of " & attemptsMax & " attempts over. "
                    End If

                Case 7
                    'replace text box input spaces
                    buff = trim_input(TextBox4.Text)

                    ' Program 7 shows "total = i"; the long and compound forms are both accepted,
                    ' but only with total before i.
                    If buff = "total=total+i" Or buff = "total+=i" Then
                        numCorrect = numCorrect + 1
                        TextBox8.Text = "CORRECT. "
                        Button1.Visible = False
                    Else
                        score = score - 1
                        TextBox8.Text = "INCORRECT. " & attempts & " out of " & attemptsMax & " attempts over. "
                    End If

                Case 8
                    'replace text box input spaces
                    buff = trim_input(TextBox1.Text)

                    ' Program 8 lists "i = i * 2" in TextBox4 ahead of the addition in TextBox6,
                    ' and the accepted fix is TextBox1 changed from 0 to 1.
                    If buff = "1" Then
                        numCorrect = numCorrect + 1
                        TextBox8.Text = "CORRECT. "
                        Button1.Visible = False
                    Else
                        score = score - 1
                        TextBox8.Text = "INCORRECT. " & attempts & " out of " & attemptsMax & " attempts over. "
                    End If

                Case 9
                    'replace text box input spaces
                    buff = trim_input(TextBox5.Text)

                    ' Program 9 is the only one that shows TextBox5; its "i + 2" must become
                    ' "i*2", an expression with no assignment, unlike cases 5 and 6.
                    If buff = "i*2" Then
                        numCorrect = numCorrect + 1
                        TextBox8.Text = "CORRECT. "
                        Button1.Visible = False
                    Else
                        score = score - 1
                        TextBox8.Text = "INCORRECT. " & attempts & " out of " & attemptsMax & " attempts over. "
                    End If

                Case 10
                    'replace text box input spaces
                    buff = trim_input(TextBox7.Text)

                    ' Program 10 leaves TextBox7 blank; the student must write the 4096 term there
                    ' in either assignment form.
                    If buff = "total=total+4096" Or buff = "total+=4096" Then
                        numCorrect = numCorrect + 1
                        TextBox8.Text = "CORRECT. "
                        Button1.Visible = False
                    Else
                        score = score - 1
                        TextBox8.Text = "INCORRECT. " & attempts & " out of " & attemptsMax & " attempts over. "
                    End If


                Case 11
                    'replace text box input spaces
                    buff = trim_input(TextBox1.Text)

                    ' Program 11 shows 4 in TextBox1; only 0 is accepted.
                    If buff = "0" Then
                        numCorrect = numCorrect + 1
                        TextBox8.Text = "CORRECT. "
                        Button1.Visible = False
                    Else
                        score = score - 1
                        TextBox8.Text = "INCORRECT. " & attempts & " out of " & attemptsMax & " attempts over. "
                    End If

                Case 12
                    'replace text box input spaces
                    buff = trim_input(TextBox1.Text)

                    ' Program 12 shows 1 in TextBox1; only 0 is accepted.
                    If buff = "0" Then
                        numCorrect = numCorrect + 1
                        TextBox8.Text = "CORRECT. "
                        Button1.Visible = False
                    Else
                        score = score - 1
                        TextBox8.Text = "INCORRECT. " & attempts & " out of " & attemptsMax & " attempts over. "
                    End If

                Case 13
                    'replace text box input spaces
                    buff = trim_input(TextBox3.Text)

                    ' Programs 13 and 14 show "<= 12" and "<= 6"; both accept "<=5" or "<6", the
                    ' same limit written two ways for an integer i.
                    If buff = "<=5" Or buff = "<6" Then
                        numCorrect = numCorrect + 1
                        TextBox8.Text = "CORRECT. "
                        Button1.Visible = False
                    Else
                        score = score - 1
                        TextBox8.Text = "INCORRECT. " & attempts & " out of " & attemptsMax & " attempts over. "
                    End If

                Case 14
                    'replace text box input spaces
                    buff = trim_input(TextBox3.Text)

                    If buff = "<=5" Or buff = "<6" Then
                        numCorrect = numCorrect + 1
                        TextBox8.Text = "CORRECT. "
                        Button1.Visible = False
                    Else
                        score = score - 1
                        TextBox8.Text = "INCORRECT. " & attempts & " out of " & attemptsMax & " attempts over. "
                    End If

                Case 15
                    'replace text box input spaces
                    buff = trim_input(TextBox1.Text)

                    ' Program 15 shows 0 in TextBox1; only 3 is accepted.
                    If buff = "3" Then
                        numCorrect = numCorrect + 1
                        TextBox8.Text = "CORRECT. "
                        Button1.Visible = False
                    Else
                        score = score - 1
                        TextBox8.Text = "INCORRECT. " & attempts & " out of " & attemptsMax & " attempts over. "
                    End If

                ' Graded exactly like cases 13 and 14, against TextBox3.
                Case 16 ' Math and While Error
                    buff = trim_input(TextBox3.Text)

                    If buff = "<=5" Or buff = "<6" Then
                        numCorrect = numCorrect + 1
                        TextBox8.Text = "CORRECT. "
                        Button1.Visible = False
                    Else
                        score = score - 1
                        TextBox8.Text = "INCORRECT. " & attempts & " out of " & attemptsMax & " attempts over. "
                    End If
            End Select

            ' The final score is listed once this last attempt is graded, so it counts.
            If attempts >= attemptsMax Then
                display_fnl_score()
            End If
        End If
    End Sub

    'Button for random program generation and display of input/output screen
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Starts a program: Random.Next excludes its upper bound, so np comes out between 1 and
        ' 15.
        Dim generator As System.Random = New System.Random
        np = generator.Next(1, 16)

        ' Label14 states the sum the corrected program is to produce, the same for every program.
        Label14.Text = "  total = 1 + 2 + 4 + 8 + 16 + ... + 4096    "

        ' Labels and boxes hidden by screen_disappear are shown again; TextBox5 and Labels 8 to 10
        ' stay hidden unless display_program shows them for program 9.
        Label2.Visible = True
        Label3.Visible = True
        Label4.Visible = True
        Label5.Visible = True
        Label6.Visible = True
        Label7.Visible = True
        Label11.Visible = True
        Label12.Visible = True
        Label13.Visible = True
        Label15.Visible = True
        TextBox1.Visible = True
        TextBox2.Visible = True
        TextBox3.Visible = True
        TextBox4.Visible = True
        TextBox6.Visible = True
        TextBox7.Visible = True
        ' Feedback from the previous attempt is hidden until this one ends.
        TextBox8.Visible = False
        ' Boxes start locked; a MouseClick handler unlocks one only when it is clicked, and that
        ' click is what updates nt.
        TextBox1.ReadOnly = True
        TextBox2.ReadOnly = True
        TextBox3.ReadOnly = True
        TextBox4.ReadOnly = True
        TextBox6.ReadOnly = True
        TextBox7.ReadOnly = True

        ' The student number is re-read on every start, but its box is hidden below, so later
        ' programs reuse the same text.
        sn = trim_input(txtStntNum.Text)

        txtInstr.Visible = False
        lblStntNum.Visible = False
        txtStntNum.Visible = False

        Button2.Visible = True
        ' The Confirm caption routes the next Button2 press into grading.
        Button2.Text = "Confirm"

        Button1.Visible = False

        ' nt is zeroed so each program gets its own single warning.
        nt = 0

        ' np must already be set, because display_program fills the boxes from it.
        display_program()

        ' The countdown restarts at 5:00; Timer1_Tick parses this M:SS text on each tick.
        Timer1.Enabled = True
        Label17.Visible = True
        Label17.Text = "5:00"
    End Sub

    ''' <summary>
    ''' Writes program np into the boxes. For each program, one box is the place to fix, and it is
    ''' the same box that the matching MouseClick handler counts as correct and that Button2_Click
    ''' grades.
    ''' </summary>
    Private Sub display_program()
        Select Case np
            Case 1
                TextBox1.Text = "1"
                TextBox2.Text = "1"
                TextBox3.Text = "< 5000"
                TextBox4.Text = "total = total + i"
                TextBox5.Text = ""
                TextBox6.Text = "i = i * 2"
                TextBox7.Text = ""
            Case 2
                TextBox1.Text = "0"
                TextBox2.Text = "0"
                TextBox3.Text = "< 5000"
                TextBox4.Text = "total = total + i"
                TextBox5.Text = ""
                TextBox6.Text = "i = i * 2"
                TextBox7.Text = ""
            Case 3
                TextBox1.Text = "0"
                TextBox2.Text = "1"
                TextBox3.Text = "< 4096"
                TextBox4.Text = "total = total + i"
                TextBox5.Text = ""
                TextBox6.Text = "i = i * 2"
                TextBox7.Text = ""
            Case 4
                TextBox1.Text = "1"
                TextBox2.Text = "0"
                TextBox3.Text = "< 5000"
                TextBox4.Text = "i = i * 2"
                TextBox5.Text = ""
                TextBox6.Text = "total = total + i"
                TextBox7.Text = ""
            Case 5
                TextBox1.Text = "0"
                TextBox2.Text = "1"
                TextBox3.Text = "< 5000"
                TextBox4.Text = "total = total + i"
                TextBox5.Text = ""
                TextBox6.Text = "i = i + 2"
                TextBox7.Text = ""
            Case 6
                TextBox1.Text = "0"
                TextBox2.Text = "1"
                TextBox3.Text = "< 5000"
                TextBox4.Text = "total = total + i"
                TextBox5.Text = ""
                TextBox6.Text = "i = i + 1"
                TextBox7.Text = ""
            Case 7
                TextBox1.Text = "0"
                TextBox2.Text = "1"
                TextBox3.Text = "< 5000"
                TextBox4.Text = "total = i"
                TextBox5.Text = ""
                TextBox6.Text = "i = i * 2"
                TextBox7.Text = ""
            Case 8
                TextBox1.Text = "0"
                TextBox2.Text = "1"
                TextBox3.Text = "< 5000"
                TextBox4.Text = "i = i * 2"
                TextBox5.Text = ""
                TextBox6.Text = "total = total + i"
                TextBox7.Text = ""
            Case 9
                ' Program 9 adds an extra line, so TextBox5 and Labels 8 to 10 are shown and
                ' Label7 is hidden; screen_disappear hides them again, and Button1_Click restores
                ' Label7 for the next program.
                TextBox5.Visible = True
                Label8.Visible = True
                Label9.Visible = True
                Label7.Visible = False

                Label10.Visible = True

                TextBox1.Text = "0"
                TextBox2.Text = "1"
                TextBox3.Text = "< 4096"
                TextBox4.Text = "total = total + i"
                TextBox5.Text = "i + 2"
                TextBox6.Text = "i = i * 4"
                TextBox7.Text = ""
            Case 10
                TextBox1.Text = "0"
                TextBox2.Text = "1"
                TextBox3.Text = "<= 1024"
                TextBox4.Text = "total = total + 3 * i"
                TextBox5.Text = ""
                TextBox6.Text = "i = i * 4"
                TextBox7.Text = ""
                Label13.Visible = True
            Case 11
                TextBox1.Text = "4"
                TextBox2.Text = "0"
                TextBox3.Text = "<= 12"
                TextBox4.Text = "i = i + 1"
                TextBox5.Text = ""
                TextBox6.Text = "total = total + power(2, i)"
                TextBox7.Text = ""
            Case 12
                TextBox1.Text = "1"
                TextBox2.Text = "0"
                TextBox3.Text = "< 6"
                TextBox4.Text = "total = total + 3 * power(4, i)"
                TextBox5.Text = ""
                TextBox6.Text = "i = i  + 1"
                TextBox7.Text = ""
            Case 13
                TextBox1.Text = "0"
                TextBox2.Text = "0"
                TextBox3.Text = "<= 12"
                TextBox4.Text = "total = total + 3 * power(4, i)"
                TextBox5.Text = ""
                TextBox6.Text = "i = i + 1"
                TextBox7.Text = ""
            Case 14
                TextBox1.Text = "0"
                TextBox2.Text = "0"
                TextBox3.Text = "<= 6"
                TextBox4.Text = "total = total + 3 * power(4, i)"
                TextBox5.Text = ""
                TextBox6.Text = "i = i + 1"
                TextBox7.Text = ""
            Case 15
                TextBox1.Text = "0"
                TextBox2.Text = "1"
                TextBox3.Text = "< 6"
                TextBox4.Text = "total = total + 3 * power(4, i)"
                TextBox5.Text = ""
                TextBox6.Text = "i = i + 1"
                TextBox7.Text = ""
            Case 16 ' Math and While Error
                TextBox1.Text = "3"
                TextBox2.Text = "1"
                TextBox3.Text = "<= 6"
                TextBox4.Text = "total = total + 3 * power(4, i)"
                TextBox5.Text = ""
                TextBox6.Text = "i = i + 1"
                TextBox7.Text = ""
        End Select
    End Sub
#End Region

#Region "Mouse Pointer Text Prepare"
    ''' <summary>
    ''' Leaving a box locks it again, so only the box just clicked can be typed in; clicking it
    ''' again unlocks it and counts once more in nt.
    ''' </summary>
    Private Sub TextBox1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.Leave
        TextBox1.ReadOnly = True
    End Sub

    Private Sub TextBox2_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.Leave
        TextBox2.ReadOnly = True
    End Sub

    Private Sub TextBox3_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.Leave
        TextBox3.ReadOnly = True
    End Sub

    Private Sub TextBox4_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.Leave
        TextBox4.ReadOnly = True
    End Sub

    Private Sub TextBox5_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.Leave
        TextBox5.ReadOnly = True
    End Sub

    Private Sub TextBox6_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox6.Leave
        TextBox6.ReadOnly = True
    End Sub

    Private Sub TextBox7_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox7.Leave
        TextBox7.ReadOnly = True
    End Sub
#End Region

#Region "Mouse Pointer Text Correction Logic"
    'When answer is incorrect the program has to be rerun again 

    Private Sub TextBox1_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseClick
        ' Clicking a box is how the student picks the faulty line. A click on the right box for np
        ' only adds to nt. A click on any other box warns while nt is 0 and ends the attempt
        ' otherwise, so clicking the right box once and then a wrong one ends the attempt with no
        ' warning.
        TextBox1.ReadOnly = False
        Select Case np
            Case 1, 8, 11, 12, 15
                nt = nt + 1
            Case Else
                Select Case nt
                    Case 0

                        MsgBox("This isn't where the error is. You still have 1 more chance.", MsgBoxStyle.OkOnly, "Hint")
                        nt = nt + 1
                    Case Else
                        ' A second wrong-box click costs an attempt and a point like a wrong
                        ' graded answer, but nothing is graded and numCorrect is unchanged.
                        attempts = attempts + 1
                        MsgBox("That was your last chance. Only 2 attempts allowed.", MsgBoxStyle.OkOnly, "Hint")
                        score = score - 1
                        TextBox8.Visible = True
                        TextBox8.Text = attempts & " out of " & attemptsMax & " attempts over. "

                        ' On the last attempt the score list is shown instead of Next Program.
                        If attempts < attemptsMax Then
                            Button1.Visible = True
                            Button1.Text = "Next Program"
                        Else
                            display_fnl_score()
                        End If

                        ' With this caption a later Button2 press quits instead of grading this
                        ' program.
                        Button2.Text = "Quit Now"

                        ' Hiding the boxes leaves no way to keep editing this program.
                        screen_disappear()
                End Select
        End Select
    End Sub

    Private Sub TextBox2_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox2.MouseClick
        ' Same pattern as TextBox1_MouseClick; TextBox2 is the right box for programs 2 and 4.
        TextBox2.ReadOnly = False
        Select Case np
            Case 2, 4
                nt = nt + 1
            Case Else
                Select Case nt
                    Case 0

                        MsgBox("This isn't where the error is. You still have 1 more chance.", MsgBoxStyle.OkOnly, "Hint")
                        nt = nt + 1
                    Case Else
                        attempts = attempts + 1
                        MsgBox("That was your last chance. Only 2 attempts allowed..", MsgBoxStyle.OkOnly, "Hint")
                        score = score - 1
                        TextBox8.Visible = True
                        TextBox8.Text = attempts & " out of " & attemptsMax & " attempts over."

                        If attempts < attemptsMax Then
                            Button1.Visible = True
                            Button1.Text = "Next Program"
                        Else
                            display_fnl_score()
                        End If

                        Button2.Text = "Quit Now"

                        screen_disappear()
                End Select
        End Select
    End Sub

    Private Sub TextBox3_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox3.MouseClick
        ' Same pattern as TextBox1_MouseClick; TextBox3 is the right box for programs 3, 13, 14
        ' and 16.
        TextBox3.ReadOnly = False
        Select Case np
            Case 3, 13, 14, 16
                nt = nt + 1
            Case Else
                Select Case nt
                    Case 0

                        MsgBox("This isn't where the error is. You still have 1 more chance.", MsgBoxStyle.OkOnly, "Hint")
                        nt = nt + 1
                    Case Else
                        attempts = attempts + 1
                        MsgBox("That was your last chance. Only 2 attempts allowed.", MsgBoxStyle.OkOnly, "Hint")
                        score = score - 1
                        TextBox8.Visible = True
                        TextBox8.Text = attempts & " out of " & attemptsMax & " attempts over."

                        If attempts < attemptsMax Then
                            Button1.Visible = True
                            Button1.Text = "Next Program"
                        Else
                            display_fnl_score()
                        End If

                        Button2.Text = "Quit Now"

                        screen_disappear()
                End Select
        End Select
    End Sub

    Private Sub TextBox4_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox4.MouseClick
        ' Same pattern as TextBox1_MouseClick; TextBox4 is the right box only for program 7.
        TextBox4.ReadOnly = False
        Select Case np
            Case 7
                nt = nt + 1
            Case Else
                Select Case nt
                    Case 0

                        MsgBox("This isn't where the error is. You still have 1 more chance.", MsgBoxStyle.OkOnly, "Hint")
                        nt = nt + 1
                    Case Else
                        attempts = attempts + 1
                        MsgBox("That was your last chance. Only 2 attempts allowed.", MsgBoxStyle.OkOnly, "Hint")
                        score = score - 1
                        TextBox8.Visible = True
                        TextBox8.Text = attempts & " out of " & attemptsMax & " attempts over."

                        If attempts < attemptsMax Then
                            Button1.Visible = True
                            Button1.Text = "Next Program"
                        Else
                            display_fnl_score()
                        End If

                        Button2.Text = "Quit Now"

                        screen_disappear()
                End Select
        End Select
    End Sub

    Private Sub TextBox5_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox5.MouseClick
        ' Same pattern as TextBox1_MouseClick; TextBox5 is the right box only for program 9, the
        ' one program that shows it.
        TextBox5.ReadOnly = False
        Select Case np
            Case 9
                nt = nt + 1
            Case Else
                Select Case nt
                    Case 0

                        MsgBox("This isn't where the error is. You still have 1 more chance.", MsgBoxStyle.OkOnly, "Hint")
                        nt = nt + 1
                    Case Else
                        attempts = attempts + 1
                        MsgBox("That was your last chance. Only 2 attempts allowed.", MsgBoxStyle.OkOnly, "Hint")
                        score = score - 1
                        TextBox8.Visible = True
                        TextBox8.Text = attempts & " out of " & attemptsMax & " attempts over."

                        If attempts < attemptsMax Then
                            Button1.Visible = True
                            Button1.Text = "Next Program"
                        Else
                            display_fnl_score()
                        End If

                        Button2.Text = "Quit Now"

                        screen_disappear()
                End Select
        End Select
    End Sub

    Private Sub TextBox6_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox6.MouseClick
        ' Same pattern as TextBox1_MouseClick; TextBox6 is the right box for programs 5 and 6.
        TextBox6.ReadOnly = False
        Select Case np
            Case 5, 6
                nt = nt + 1
            Case Else
                Select Case nt
                    Case 0

                        MsgBox("This isn't where the error is. You still have 1 more chance.", MsgBoxStyle.OkOnly, "Hint")
                        nt = nt + 1
                    Case Else
                        attempts = attempts + 1
                        MsgBox("That was your last chance. Only 2 attempts allowed.", MsgBoxStyle.OkOnly, "Hint")
                        score = score - 1
                        TextBox8.Visible = True
                        TextBox8.Text = attempts & " out of " & attemptsMax & " attempts over."

                        If attempts < attemptsMax Then
                            Button1.Visible = True
                            Button1.Text = "Next Program"
                        Else
                            display_fnl_score()
                        End If

                        Button2.Text = "Quit Now"

                        screen_disappear()
                End Select
        End Select
    End Sub

    Private Sub TextBox7_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox7.MouseClick
        ' Same pattern as TextBox1_MouseClick; TextBox7 is the right box only for program 10.
        TextBox7.ReadOnly = False
        Select Case np
            Case 10
                nt = nt + 1
            Case Else
                Select Case nt
                    Case 0

                        MsgBox("This isn't where the error is. You still have 1 more chance.", MsgBoxStyle.OkOnly, "Hint")
                        nt = nt + 1
                    Case Else
                        attempts = attempts + 1
                        MsgBox("That was your last chance. Only 2 attempts allowed.", MsgBoxStyle.OkOnly, "Hint")
                        score = score - 1
                        TextBox8.Visible = True
                        TextBox8.Text = attempts & " out of " & attemptsMax & " attempts over."

                        If attempts < attemptsMax Then
                            Button1.Visible = True
                            Button1.Text = "Next Program"
                        Else
                            display_fnl_score()
                        End If

                        Button2.Text = "Quit Now"

                        screen_disappear()
                End Select
        End Select
    End Sub

#End Region

#Region "Visibility and utility functions"
    'A function for query the program's output screen disappearance preparation
    Private Sub screen_disappear()
        ' TextBox8, Label14, Label17 and ListBox1 are left as they are, so the feedback, task
        ' line, clock and score stay visible.
        ' The hidden program's countdown stops, so a lost attempt is not counted again at 0:00.
        Timer1.Enabled = False
        ' Every box is hidden, including TextBox5, which only program 9 shows, so nothing carries
        ' over to the next program.
        TextBox1.Visible = False
        TextBox2.Visible = False
        TextBox3.Visible = False
        TextBox4.Visible = False
        TextBox5.Visible = False
        TextBox6.Visible = False
        TextBox7.Visible = False

        ' All program labels go too; Button1_Click shows the common ones again, and
        ' display_program shows Labels 8 to 10 for program 9 only.
        Label2.Visible = False
        Label3.Visible = False
        Label4.Visible = False
        Label5.Visible = False
        Label6.Visible = False
        Label7.Visible = False
        Label8.Visible = False
        Label9.Visible = False
        Label10.Visible = False
        Label11.Visible = False
        Label12.Visible = False
        Label13.Visible = False
        Label15.Visible = False
    End Sub

    ''' <summary>
    ''' Returns str with every space character removed, not only those at the ends; for example "
    ''' total += i " becomes "total+=i". An empty string gives an empty result.
    ''' </summary>
    Function trim_input(ByVal str As String) As String
        Dim ch, total As String
        Dim i As Integer

        ch = ""
        total = ""

        ' Trim drops outer whitespace of any kind; the loop then drops inner spaces one character
        ' at a time, keeping other characters such as tabs.
        str = str.Trim

        For i = 0 To str.Length - 1
            ch = str.Substring(i, 1)

            If ch <> " " Then
                total = total & ch
            End If
        Next

        Return total
    End Function
#End Region

#Region "Score Button Functions"
    ''' <summary>
    ''' Fills ListBox1 with the attempt count, the number correct, a percentage and a check digit;
    ''' callers reach it only with attempts at 1 or more.
    ''' </summary>
    Private Sub display_fnl_score()
        Dim fmt As String

        ' Labels are left-aligned in 17 characters and values right-aligned in 6, so the columns
        ' line up in the list.
        fmt = "{0,-17}{1,6}"

        Label16.Visible = True
        ListBox1.Visible = True
        ' Clearing first keeps a second call from adding duplicate rows.
        ListBox1.Items.Clear()

        ListBox1.Items.Add(String.Format(fmt, "Total Attempts: ", attempts))
        ListBox1.Items.Add(String.Format(fmt, "Number Correct: ", numCorrect))
        ListBox1.Items.Add("")
        ' Both operands are Doubles, so 1 correct in 4 attempts gives "25/100", while 1 in 3
        ' prints a long fraction.
        ListBox1.Items.Add(String.Format(fmt, "FINAL SCORE: ", numCorrect * 100.0 / attempts & "/100"))
        ' Val reads only the leading digits of sn, and * binds tighter than Mod, so this is the
        ' last digit of twice the number; for sn "1234", 2468 Mod 10 gives 8, and a non-numeric sn
        ' gives 0.
        ListBox1.Items.Add(String.Format(fmt, "SECURITY CODE: ", "" & CStr(2 * Val(sn) Mod 10 Mod 10)))
    End Sub

#End Region

    ''' <summary>
    ''' Counts Label17 down by one second per tick and ends the attempt once the time passes 0:00.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim timeLen As Integer = Label17.Text.Length
        Dim minValue As Integer
        Dim secValue As Integer

        ' Label17 must hold M:SS with a one-digit minute: the seconds come from the last two
        ' characters and the minutes from the first character only.
        secValue = CInt(Label17.Text.Substring(timeLen - 2, 2))
        minValue = CInt(Label17.Text.Substring(0, 1))

        ' Adding 59 and taking Mod 60 subtracts one with wrap-around, so 37 becomes 36 and 00
        ' becomes 59.
        secValue = (secValue + 59) Mod 60

        ' A wrap to 59 borrows a minute, so 5:00 becomes 4:59 and 0:00 gives minute -1.
        If secValue = 59 Then
            minValue = minValue - 1
        End If

        ' Minute -1 means time ran out, and the attempt is lost like a wrong answer: score and
        ' attempts change and the program is hidden.
        If minValue < 0 Then
            Timer1.Enabled = False
            score = score - 1
            attempts = attempts + 1

            If attempts < attemptsMax Then
                Button1.Visible = True
                Button1.Text = "Next Program"
            Else
                display_fnl_score()
            End If

            Button2.Text = "Quit Now"

            screen_disappear()

        Else
            ' Seconds below 10 are zero-padded to keep the two-digit form the next tick parses.
            If secValue < 10 Then
                Label17.Text = CStr(minValue) & ":0" & CStr(secValue)
            Else
                Label17.Text = CStr(minValue) & ":" & CStr(secValue)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Nothing runs at load; the first program appears only when Button1_Click runs.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace
