' Stand-in for the message boxes of the CYMENEX.GoliathNet framework: a small modal WinForms dialog
' with the text in a label named "lblMessage" and one button per answer.
Namespace CYMENEX.GoliathNet

    Public Module CYMENEXMessaegeBoxes

        Public Sub CYMENEXMessageBoxOK(tcText As String, tcCaption As String, toIcon As MessageBoxIcon)
            mmks_show(tcText, tcCaption, {DialogResult.OK}, 0)
        End Sub

        Public Function CYMENEXMessageBoxYesNo(tcText As String, tcCaption As String, toDefaultButton As MessageBoxDefaultButton) As DialogResult
            Return mmks_show(tcText, tcCaption, {DialogResult.Yes, DialogResult.No}, If(toDefaultButton = MessageBoxDefaultButton.Button2, 1, 0))
        End Function

        Private Function mmks_show(tcText As String, tcCaption As String, taAnswers As DialogResult(), tnDefault As Integer) As DialogResult
            Using loForm As New Form With {.Text = tcCaption, .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterScreen, .ClientSize = New Size(420, 150), .MinimizeBox = False, .MaximizeBox = False}
                loForm.Controls.Add(New Label With {.Name = "lblMessage", .Text = tcText, .Location = New Point(12, 12), .Size = New Size(396, 90)})
                For i = 0 To taAnswers.Length - 1
                    Dim loButton As New Button With {.Name = "btn" & taAnswers(i).ToString(), .Text = If(taAnswers(i) = DialogResult.OK, "OK", If(taAnswers(i) = DialogResult.Yes, "Ja", "Nein")), .DialogResult = taAnswers(i), .Location = New Point(420 - 90 * (taAnswers.Length - i), 112)}
                    loForm.Controls.Add(loButton)
                    If i = tnDefault Then loForm.AcceptButton = loButton
                Next
                Return loForm.ShowDialog()
            End Using
        End Function

    End Module

End Namespace
