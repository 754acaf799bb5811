Namespace MyUtils
Friend Class TBCtrl

    ''methods for reading and setting TextBox properites


    Public Shared Sub ConfigurePWDTextBox(TB As TextBox)
        Try

            With TB
                ' An empty box shows a gray "Password" hint with masking off so it reads as text;
                ' a filled box is masked. Once the hint is set the box is no longer empty, so a
                ' later call masks it too.
                If .TextLength = 0 Then
                    .ForeColor = Color.Gray
                    .PasswordChar = Chr(0)
                    .Text = "Password"
                Else
                    .ForeColor = Color.Black
                    .PasswordChar = "*"
                End If

            End With

        Catch Ex As Exception
            Throw
        End Try
    End Sub
    Public Shared Sub SetTextFieldsSelection(ByVal Ctrls As System.Windows.Forms.Control.ControlCollection)
        Dim TBCtrl As TextBox = Nothing
        Try
            'sets all text boxes to highlight text when clicked (rather than typing thru only one letter)
            For Each Ctrl As Control In Ctrls
                ' Only direct children are visited, and text that is already selected is left
                ' alone.
                TBCtrl = TryCast(Ctrl, TextBox)
                If TBCtrl IsNot Nothing Then
                    If TBCtrl.SelectionLength = 0 Then
                        TBCtrl.SelectionStart = 0
                        TBCtrl.SelectionLength = TBCtrl.TextLength
                    End If
                End If
            Next
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            TBCtrl = Nothing
        End Try


    End Sub
    Public Shared Sub SetReadOnly(ByVal TBCtrl As System.Windows.Forms.TextBox, ByVal NewVal As Boolean)
        'sets or resets the narrow border and marks the field as input or output only 
        Try
            If NewVal Then
                TBCtrl.ReadOnly = True
                TBCtrl.BorderStyle = BorderStyle.FixedSingle
            Else
                TBCtrl.ReadOnly = False 'setting this false, doesnt set to 3D so now I have to set it separately
                TBCtrl.BorderStyle = BorderStyle.Fixed3D
            End If
        Catch ex As Exception
            DisplayError(ex, True)
        End Try

    End Sub
    Public Shared Function GetValue(ByVal TBCtrl As System.Windows.Forms.TextBox) As Decimal
        Try
            ' Empty and non-numeric text both return 0.
            If TBCtrl.Text = "" Then
                Return 0
            Else
                Return CDec(TBCtrl.Text)
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function

End Class
End Namespace
