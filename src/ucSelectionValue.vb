''' <summary>
''' A search-criterion value editor that shows one of three input forms, chosen by the field type
''' given to Configure: a combo box, a combo paired with a date entry, or a text box with an
''' optional lookup button. Configure must run before Value is read or written, because both branch
''' on the stored control type. Value converts between a plain string and whichever control is in
''' use. Combos prefer the bound SelectedValue over typed text, dates come back as MM/dd/yyyy, and
''' non-date text in date mode is treated as a special-date choice in the combo. Edits in any child
''' control surface through the single ValueChanged event.
''' </summary>
Public Class ucSelectionValue


    Private mControlType As SearchFieldControlType
    Private mOrgValue As String
    ''' <summary>
    ''' Kept between Configure calls, so passing Nothing reuses the previous combo source.
    ''' </summary>
    Private mAdditional As String = ""

    Public Event ValueChanged(ByVal Sender As ucSelectionValue, ByVal e As EventArgs)

    ''' <summary>
    ''' Only stored and returned here; nothing in this class compares it with Value.
    ''' </summary>
    Public Property OriginalValue() As String
        Get
            Return mOrgValue
        End Get
        Set(ByVal value As String)
            mOrgValue = value
        End Set
    End Property


    Public Property Value() As String
        Get
            Select Case mControlType
                Case SearchFieldControlType.ComboBox
                    ' A bound combo yields its value member; when that is missing or blank, such
                    ' as free text typed into an editable combo, the displayed text is returned
                    ' instead.
                    Dim myValue As String = combValue.SelectedValue
                    If myValue IsNot Nothing AndAlso myValue.Trim <> "" Then Return myValue

                    Return combValue.Text

                Case SearchFieldControlType.DateField

                    ' A hidden date entry means a special-date name is selected, so that name is
                    ' returned rather than a date.
                    If Not ucdValue.Visible Then Return combValue.Text

                    If IsDate(ucdValue.DateValue) Then
                        ' Any parseable date is normalised to month/day/four-digit-year text,
                        ' whatever format it was entered in.
                        Return String.Format("{0:MM/dd/yyyy}", CDate(ucdValue.DateValue))
                    Else
                        Return ""
                    End If

                Case SearchFieldControlType.Lookup, SearchFieldControlType.TextBox
                    Return tbValue.Text

                Case Else
                    MsgBox("New Selection Control Type - " & mControlType.ToString)

                    Return ""
            End Select

        End Get
        Set(ByVal value As String)
            Select Case mControlType
                Case SearchFieldControlType.ComboBox

                    combValue.Text = value

                Case SearchFieldControlType.DateField
                    ' Mirrors the getter: a real date shows the date entry under index 0, other
                    ' non-blank text is taken as a special-date name with the date entry hidden,
                    ' and blank resets to an empty date entry.
                    If IsDate(value) Then
                        ' Index 0 is "<Enter Date>", with the date entry shown.
                        combValue.SelectedIndex = 0
                        ucdValue.Visible = True
                        ucdValue.DateValue = String.Format("{0:MM/dd/yyyy}", CDate(value))
                    Else
                        If value.Trim.Length > 0 Then
                            combValue.Text = value
                            ucdValue.Visible = False
                        Else
                            combValue.SelectedIndex = 0
                            ucdValue.Visible = True
                            ucdValue.DateValue = ""
                        End If
                    End If

                Case SearchFieldControlType.Lookup, SearchFieldControlType.TextBox
                    tbValue.Text = value

                Case Else
                    MsgBox("New Selection Control Type - " & mControlType.ToString)
            End Select

        End Set
    End Property

    Friend Sub Configure(ByVal ControlType As SearchFieldControlType, ByVal Additional As String, ByVal SrchType As SearchType)

        Try
            ' None leaves the previous type in place, so a call can change only the combo source.
            If ControlType <> SearchFieldControlType.None Then
                mControlType = ControlType
            End If

            If Additional IsNot Nothing Then mAdditional = Additional

            Select Case mControlType

                Case SearchFieldControlType.ComboBox
                    combValue.Visible = True
                    ' Only "YesNo" restricts the combo to its list; other combos allow typing,
                    ' which is why the Value getter falls back to Text.
                    If mAdditional = "YesNo" Then combValue.DropDownStyle = ComboBoxStyle.DropDownList

                    combValue.SelectedIndex = -1
                    tbValue.Visible = False
                    butLkupValue.Visible = False
                    ucdValue.Visible = False

                    ' Plain combos always load with SearchType.Between, so SrchType only affects
                    ' date fields.
                    LoadCombo(mAdditional, SearchType.Between)

                Case SearchFieldControlType.DateField
                    combValue.Visible = True
                    combValue.DropDownStyle = ComboBoxStyle.DropDownList

                    tbValue.Visible = False
                    butLkupValue.Visible = False
                    ucdValue.Visible = True
                    ' The date entry is layered above the combo where the two overlap.
                    ucdValue.BringToFront()
                    combValue.SendToBack()

                    LoadCombo("SpecialDates", SrchType)

                Case SearchFieldControlType.Lookup
                    combValue.Visible = False
                    tbValue.Visible = True
                    tbValue.Clear()
                    butLkupValue.Visible = True
                    ucdValue.Visible = False

                Case SearchFieldControlType.TextBox
                    combValue.Visible = False
                    tbValue.Visible = True
                    butLkupValue.Visible = False
                    ucdValue.Visible = False

                Case Else
                    MsgBox("New Selection Control Type - " & mControlType.ToString)
            End Select


        Catch ex As Exception
            DisplayError(ex, True)

        End Try

    End Sub

    Private Sub LoadCombo(ByVal Additional As String, ByVal SrchType As SearchType)

        ' Unbinding first is required, because a combo's Items cannot be changed while a
        ' DataSource is bound.
        combValue.DataSource = Nothing
        If Additional = "SpecialDates" Then
            LoadSpecialDateCombo(combValue, SrchType)
        ElseIf Additional <> "" Then
            MyLoadSearchCombo(Additional, combValue)
        End If

    End Sub

    Private Sub LoadSpecialDateCombo(ByRef CombCtrl As ComboBox, ByVal SrchType As SearchType)
        Try
            combValue.Items.Clear()
            combValue.Items.Add("<Enter Date>")
            ' Enum values come in declaration order; for any search type but EqualTo, the loop
            ' stops after adding Tomorrow, so later names appear only for equality searches.
            For Each item As SearchSpecialDateTypes In [Enum].GetValues(GetType(SearchSpecialDateTypes))
                combValue.Items.Add(item.ToString)
                If SrchType <> SearchType.EqualTo AndAlso item = SearchSpecialDateTypes.Tomorrow Then Exit For
            Next
        Catch ex As Exception
            DisplayError(ex, True)
        Finally
            ' Runs even if filling fails, leaving "<Enter Date>" selected with the date entry
            ' shown.
            combValue.SelectedIndex = 0
            ucdValue.Visible = True
        End Try

    End Sub

    Private Sub combValue_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles combValue.SelectionChangeCommitted

        Try
            If mControlType = SearchFieldControlType.DateField Then
                ' Only index 0 needs the date entry; picking a special date hides it so Value
                ' returns the name.
                ucdValue.Visible = (combValue.SelectedIndex = 0)
            End If

            ' SelectionChangeCommitted fires only on user selection, so setting SelectedIndex or
            ' Text in code does not raise ValueChanged here.
            RaiseEvent ValueChanged(Me, Nothing)

        Catch ex As Exception
            DisplayError(ex, True)

        End Try

    End Sub

    Private Sub ucdValue_DateChanged(ByVal Sender As ucDate, ByVal e As EventArgs) Handles ucdValue.DateChanged
        RaiseEvent ValueChanged(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Unlike the combo, TextChanged also fires on code changes, so the Value setter and the Clear
    ''' in Configure raise ValueChanged.
    ''' </summary>
    Private Sub tbValue_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbValue.TextChanged
        RaiseEvent ValueChanged(Me, Nothing)
    End Sub
End Class
