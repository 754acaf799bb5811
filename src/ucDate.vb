' A date entry control that pairs a masked text box with a date picker and keeps them in step.
' Typed text is checked and reformatted to MM/dd/yyyy on leaving the box, and a date picked from
' the calendar is copied into the box before focus moves on. DateValue reads and writes the box's
' text, and DateChanged fires on every change to that text.
Imports System.ComponentModel


Public Class ucDate

    Public Event DateChanged(ByVal Sender As Object, ByVal e As EventArgs)

    Public Property DateValue() As String

        Get

            ' Returns the raw masked text, so callers must handle a blank mask or an unfinished
            ' date.
            Return mtbDate.Text

        End Get

        Set(ByVal Value As String)

            ' Text that is not a date clears the box, and the picker keeps its earlier value.
            If IsDate(Value) Then

                mtbDate.Text = Format(CDate(Value), "MM/dd/yyyy")
                ' The picker is only set when the formatted text parses back as a date.
                If IsDate(mtbDate.Text) Then dtpDate.Text = mtbDate.Text

            Else

                mtbDate.Clear()

            End If

        End Set

    End Property

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub


    Private Sub mtbDate_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles mtbDate.Enter

        Try

            DirectCast(sender, MaskedTextBox).Focus()
            ' Selecting all text on entry lets the user retype the whole date.
            DirectCast(sender, MaskedTextBox).SelectAll()

        Catch ex As Exception

            'Do nothing we just want to try

        End Try

    End Sub

    Private Sub mtbDate_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles mtbDate.Validated

        If IsDate(mtbDate.Text) Then

            mtbDate.Text = Format(CDate(mtbDate.Text), "MM/dd/yyyy")
            dtpDate.Text = mtbDate.Text

        Else

            ' A blank box unchecks the picker, so it does not keep a stale date.
            dtpDate.Checked = False

        End If

    End Sub

    Private Sub dtpDate_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpDate.CloseUp

        If mtbDate.Text <> dtpDate.Text Then

            mtbDate.Text = dtpDate.Text

            'Move to the next field
            If TypeOf Me.Parent() Is ucSelectionValue Then
                ' Inside a ucSelectionValue the next control is searched from the grandparent,
                ' since the parent holds only this control.
                Me.Parent.Parent.SelectNextControl(Me, True, True, True, True)
            Else
                Me.Parent.SelectNextControl(Me, True, True, False, True)
            End If

        End If

    End Sub

    Private Sub mtbDate_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mtbDate.Validating

        ' The blank mask text is allowed; anything else must parse, and cancelling keeps focus in
        ' the box.
        If mtbDate.Text <> "  /  /" AndAlso Not IsDate(mtbDate.Text) Then

            MsgBox("Please enter a valid date or leave blank", MsgBoxStyle.Information, gMsgTitle)
            e.Cancel = True

        ElseIf IsDate(mtbDate.Text) AndAlso (CDate(mtbDate.Text) < dtpDate.MinDate Or CDate(mtbDate.Text) > dtpDate.MaxDate) Then

            ' A date outside the picker's range is rejected, because assigning it to the picker
            ' would fail.
            MsgBox("Please enter a date between " & dtpDate.MinDate & " and " & dtpDate.MaxDate & ".", MsgBoxStyle.Information, gMsgTitle)
            e.Cancel = True

        End If

    End Sub

    Private Sub mtbDate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mtbDate.TextChanged

        ' This fires for typed changes and for text set by code, so handlers may see unfinished
        ' dates.
        RaiseEvent DateChanged(Me, Nothing)

    End Sub

End Class
