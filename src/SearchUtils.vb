Friend Class SearchUtils

  ''' <summary>
  ''' Returns a single condition. Value2 is used only by Between and NotBetween. Additional is
  ''' passed down unchanged, and "YesNo" turns text values into 1 or 0. An unrecognised SearchType
  ''' shows a message box and returns "".
  ''' </summary>
  Public Shared Function GenerateWhereClause(ByVal DataType As modSearchField.SearchFieldDataType, ByVal DBName As String, ByVal SearchType As modSearchField.SearchType, _
                                                 ByVal Value1 As String, ByVal Value2 As String, _
                                                 ByVal ForCRW As Boolean, ByVal Additional As String) As String

    Dim WhereClause As String = ""
    Dim TransValue1 As String = ""
    Dim TransValue2 As String = ""

    Dim MyField As String = ""

    Try
      If ForCRW Then
        ' For example, DBName "Orders.Status" becomes "{Orders.Status}" before any date wrapping
        ' is added.
        MyField = "{" & DBName & "}"
      Else
        MyField = DBName
      End If

      ' Date fields are wrapped so their time portion is dropped, and comparisons then match whole
      ' days.
      MyField = ConfigureDBField(DataType, MyField, ForCRW)

      ' A period keyword in Value1 overrides SearchType completely: the result is always an
      ' inclusive >= ... <= range, whatever operator was chosen.
      WhereClause = CheckSpecialDateRange(DataType, MyField, Value1, ForCRW, False, Additional)

      If WhereClause = "" Then
        ' Both values are converted even when only one is used, so an invalid Value2 can throw
        ' even for EqualTo.
        TransValue1 = ConfigureValue(DataType, Value1, Additional, ForCRW)
        TransValue2 = ConfigureValue(DataType, Value2, Additional, ForCRW)

        Select Case SearchType
          Case modSearchField.SearchType.EqualTo
            WhereClause = MyField & " = " & TransValue1
          Case modSearchField.SearchType.NotEqualTo
            If DataType = modSearchField.SearchFieldDataType.TextField Then
              ' A plain <> never matches null rows, so null text is added explicitly, giving
              ' "(Name <> 'Bob' Or Name Is Null )".
              WhereClause = "(" & MyField & " <> " & TransValue1 & " Or " & MyField & " Is Null )"
            Else
              WhereClause = MyField & " <> " & TransValue1
            End If
          Case modSearchField.SearchType.LessThan
            WhereClause = MyField & " < " & TransValue1
          Case modSearchField.SearchType.LessThanOrEqualTo
            WhereClause = MyField & " <= " & TransValue1
          Case modSearchField.SearchType.GreaterThan
            WhereClause = MyField & " > " & TransValue1
          Case modSearchField.SearchType.GreaterThanOrEqualTo
            WhereClause = MyField & " >= " & TransValue1
          Case modSearchField.SearchType.Between
            ' Inclusive on both ends; the end dates themselves match because date fields are
            ' truncated to the day.
            WhereClause = "(" & MyField & " >= " & TransValue1 & " And " & MyField & " <= " & TransValue2 & ")"
          Case modSearchField.SearchType.NotBetween
            ' Excludes both endpoints, the exact complement of Between.
            WhereClause = "(" & MyField & " < " & TransValue1 & " Or " & MyField & " > " & TransValue2 & ")"
          Case modSearchField.SearchType.IsBlank
            If ForCRW Then
              If DataType = modSearchField.SearchFieldDataType.TextField Then
                ' For text, an empty string counts as blank alongside null.
                WhereClause = "(IsNull(" & MyField & ") Or " & MyField & " = '')"
              Else
                WhereClause = "IsNull(" & MyField & ")"
              End If
            Else
              If DataType = modSearchField.SearchFieldDataType.TextField Then
                WhereClause = "(" & MyField & " Is Null Or " & MyField & " = '')"
              Else
                WhereClause = MyField & " Is Null"
              End If
            End If
          Case modSearchField.SearchType.IsNotBlank
            If ForCRW Then
              If DataType = modSearchField.SearchFieldDataType.TextField Then
                WhereClause = "(Not IsNull(" & MyField & ") And " & MyField & " <> '')"
              Else
                WhereClause = "Not IsNull(" & MyField & ")"
              End If
            Else
              If DataType = modSearchField.SearchFieldDataType.TextField Then
                WhereClause = "(" & MyField & " Is Not Null And " & MyField & " <> '')"
              Else
                WhereClause = MyField & " Is Not Null"
              End If
            End If
          Case modSearchField.SearchType.Contains
            If ForCRW Then
              ' Contains and StartsWith use the raw Value1, so special keywords are not translated
              ' here; only quotes are escaped.
              WhereClause = MyField & " Like '*" & MyUtils.General.EncodeQuote(Value1) & "*'"
            Else
              WhereClause = MyField & " Like '%" & MyUtils.General.EncodeQuote(Value1) & "%'"
            End If
          Case modSearchField.SearchType.StartsWith
            If ForCRW Then
              WhereClause = MyField & " Like '" & MyUtils.General.EncodeQuote(Value1) & "*'"
            Else
              WhereClause = MyField & " Like '" & MyUtils.General.EncodeQuote(Value1) & "%'"
            End If
          Case modSearchField.SearchType.IsOneOf

            ' Each item is translated on its own inside ConfigureValue.
            Dim myValues As String() = Value1.Split("|"c)

            If myValues.Length = 0 Then
              WhereClause = MyField & " = " & ConfigureValue(DataType, "", Additional, ForCRW)
            ElseIf myValues.Length = 1 Then
              ' A single item, including an empty Value1, gets a plain equality without
              ' parentheses.
              WhereClause = MyField & " = " & ConfigureValue(DataType, myValues(0), Additional, ForCRW)
            Else
              WhereClause = "("
              For Each cMyValue As String In myValues
                WhereClause = WhereClause & MyField & " = " & ConfigureValue(DataType, cMyValue, Additional, ForCRW) & " Or "
              Next cMyValue
              ' Drops the last "Or " and keeps its preceding space before the closing parenthesis.
              WhereClause = WhereClause.Substring(0, WhereClause.Length - 3) & ")"
            End If
          Case Else
            MsgBox("New Search Type - " & SearchType.ToString())
        End Select

      End If

    Catch exp As Exception
      Throw
    End Try

    Return WhereClause

  End Function
  ''' <summary>
  ''' Turns one raw value into a literal for the target syntax. An empty date value yields "", and
  ''' an empty numeric value passes through as "".
  ''' </summary>
  Public Shared Function ConfigureValue(ByVal DataType As modSearchField.SearchFieldDataType, ByVal Value As String, ByVal Additional As String, ByVal ForCRW As Boolean) As String

    Dim myValue As String = ""

    Try
      ' Keywords are resolved first, so "today+2" is already a formatted date before CDate or
      ' IsDate sees it.
      Value = TranslateSpecialSelectValues(DataType, Value)

      Select Case DataType
        Case modSearchField.SearchFieldDataType.DateField
          If Not Value = "" Then
            If ForCRW Then
              ' CDate parses with the current culture, and the result is emitted as year, month
              ' and day with the time at midnight.
              myValue = "DateTime(" & CDate(Value).Year & "," & CDate(Value).Month & "," & CDate(Value).Day & ",0,0,0)"
            Else
              If MyUtils.GlobalVars.mIsMSAccessDB Then
                ' A value containing # or one that is not a date is rejected, because it would
                ' otherwise break out of the # delimiters.
                If Value.Contains("#") OrElse Not IsDate(Value) Then
                  Throw New ArgumentException("Invalid date search value - " & Value)
                End If
                myValue = "#" & Value & "#"
              Else
                myValue = "'" & MyUtils.General.EncodeQuote(Value) & "'"
              End If
            End If
          End If

        Case modSearchField.SearchFieldDataType.NumericField
          Dim parsedNumber As Decimal
          ' Parsing uses the invariant culture with Float style, which allows a sign, a decimal
          ' point and an exponent but no thousands separator. A valid value is inserted verbatim,
          ' not the parsed Decimal.
          If Not Value = "" AndAlso Not Decimal.TryParse(Value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, parsedNumber) Then
            Throw New ArgumentException("Invalid numeric search value - " & Value)
          End If
          myValue = Value

        Case modSearchField.SearchFieldDataType.TextField
          ' The comparison with "Yes" is case-sensitive; any other text, including "yes", becomes
          ' 0. The integer is implicitly converted to the string "1" or "0".
          If Additional = "YesNo" Then
            If Value = "Yes" Then
              myValue = 1
            Else
              myValue = 0
            End If
          Else
            myValue = "'" & MyUtils.General.EncodeQuote(Value) & "'"
          End If
        Case modSearchField.SearchFieldDataType.YesNoField
          If Value = "Yes" Then
            myValue = 1
          Else
            myValue = 0
          End If

        Case Else
          ' An unknown data type returns "" after the message.
          MsgBox("New Search Field Data Type - " & DataType.ToString())
      End Select

    Catch exp As Exception
      Throw
    End Try

    Return myValue

  End Function
  Public Shared Function TranslateSpecialSelectValues(ByVal DataType As modSearchField.SearchFieldDataType, ByVal CodedValue As String) As String
    ' Translate the original value to a different value, depending on 
    ' if the "special select" coded value resolves differently.
    ' Example, an Equals "YESTERDAY" is actually an Equals of yesterday's date

    Dim rtnValue As String = CodedValue
    ' Matching is trimmed and case-insensitive, but an unmatched value is returned exactly as
    ' given.
    Dim myCodedValue As String = CodedValue.Trim.ToLower
    Dim delta As Integer = 0
    Dim idxDelta As Integer = 0
    ' The local Today shadows the built-in and is captured once, so every offset is relative to
    ' the same instant.
    Dim Today As Date = Now()

    Try

      If myCodedValue.Length > 0 Then

        'Handle a potential Relative Adjustment to the Special Select Value
        'Handles the following:  "yesterday", "today", "tomorrow"
        'Example:  Tomorrow-1  = Today
        'Example:  Today + 5 = 5 Days from Today
        Select Case DataType

          Case modSearchField.SearchFieldDataType.DateField
            ' "-" is searched first, then "+". For "today+5", Substring gives "+5", Val gives 5
            ' and the keyword left is "today". For "yesterday-2", delta is -2, so the date is 3
            ' days back.
            idxDelta = myCodedValue.LastIndexOf("-")
            If idxDelta = -1 Then
              idxDelta = myCodedValue.LastIndexOf("+")
            End If

            If idxDelta > -1 Then
              delta = Val(myCodedValue.Substring(idxDelta))
              myCodedValue = myCodedValue.Substring(0, idxDelta).Trim
            End If

            ' Text left after splitting that matches no keyword, such as a dash-separated date,
            ' keeps rtnValue unchanged.
            Select Case Trim(LCase(myCodedValue))
              Case "yesterday"
                rtnValue = String.Format(gcDate, DateAdd(DateInterval.Day, -1 + delta, Today))

              Case "today"
                rtnValue = String.Format(gcDate, DateAdd(DateInterval.Day, delta, Today))

              Case "tomorrow"
                rtnValue = String.Format(gcDate, DateAdd(DateInterval.Day, 1 + delta, Today))

            End Select

          Case modSearchField.SearchFieldDataType.NumericField
            Select Case Trim(LCase(myCodedValue))
              Case "@inactive", "@false"
                ' The assignment converts the integer to the string "0".
                rtnValue = 0

              Case "@active", "@true"
                rtnValue = 1

            End Select

        End Select

        ' Only values that no case above changed are offered to MyTranslateSpecialValues.
        If rtnValue = CodedValue Then
          rtnValue = MyTranslateSpecialValues(rtnValue, "")
        End If

      End If

    Catch exp As Exception
      ' Errors are shown, not rethrown, and the Finally block still returns rtnValue, which may be
      ' the original value.
      DisplayError(exp, True)
    Finally
      TranslateSpecialSelectValues = rtnValue
    End Try

  End Function
  ''' <summary>
  ''' Recognises period keywords case-insensitively, without trimming, and returns "" for anything
  ''' else. With ForEnglish it returns "Between first And second" text; otherwise it returns a
  ''' parenthesised range on DBName with a trailing space.
  ''' </summary>
  Public Shared Function CheckSpecialDateRange(ByVal DataType As modSearchField.SearchFieldDataType, ByVal DBName As String, ByVal Value1 As String, ByVal ForCRW As Boolean, ByVal ForEnglish As Boolean, ByVal Additional As String) As String

    Dim FirstDate As String = ""
    Dim SecondDate As String = ""
    Dim WhereClause As String = ""

    Try

      Select Case LCase(Value1)
        Case "wtd"
          'WTD - second date is today, first date is first day of the week
          SecondDate = Format(Now, "MM/dd/yyyy")
          ' Weekday counts Sunday as 1, so going back Weekday-1 days lands on Sunday. On a
          ' Wednesday (Weekday 4) that is 3 days back.
          FirstDate = Format(DateAdd("d", 0 - (Weekday(Now) - 1), Now), "MM/dd/yyyy")

        Case "lastweek"
          'last week - second date is last saturday, first date is the sunday before it
          SecondDate = Format(DateAdd("d", 0 - Weekday(Now), Now), "MM/dd/yyyy")
          FirstDate = Format(DateAdd("d", -6, SecondDate), "MM/dd/yyyy")

        Case "nextweek"
          'next week - first date is next sunday, second date is next saturday
          FirstDate = Format(DateAdd("d", 8 - Weekday(Now), Now), "MM/dd/yyyy")
          SecondDate = Format(DateAdd("d", 6, FirstDate), "MM/dd/yyyy")

        Case "mtd"
          'MTD - second date is today, first date is the first day of the month
          SecondDate = Format(Now, "MM/dd/yyyy")
          FirstDate = Format(DateSerial(Year(SecondDate), Month(SecondDate), 1), "MM/dd/yyyy")

        Case "lastmonth"
          'last month - second date is the last day of last month
          '            - first date is the first date of last month
          SecondDate = Format(DateAdd("d", -1, DateSerial(Year(Now), Month(Now), 1)), "MM/dd/yyyy")
          FirstDate = Format(DateSerial(Year(SecondDate), Month(SecondDate), 1), "MM/dd/yyyy")

        Case "nextmonth"
          'next month - first date is the first day of next month
          '          - second date is the last day of next month
          SecondDate = Format(DateAdd("d", -1, DateSerial(Year(Now), Month(Now) + 2, 1)), "MM/dd/yyyy")
          FirstDate = Format(DateSerial(Year(SecondDate), Month(SecondDate), 1), "MM/dd/yyyy")

        Case "qtd"
          'QTD - first date is first day of the quarter, second date is today
          'full quarters would be 1/1 - 3/31, 4/1 - 6/30, 7/1 - 9/30, 10/1 - 12/31
          SecondDate = Format(Now, "MM/dd/yyyy")
          FirstDate = GetQuarterDate(Year(SecondDate), DatePart("q", SecondDate), True)

        Case "lastqtr"
          'last qtr - second date is the last date of last quarter (except if this is Q1, then it is Q4 #Year - 1#)
          '          - first date is the first date of that quarter
          SecondDate = GetQuarterDate(Year(Now), DatePart("q", Now) - 1, False)
          FirstDate = GetQuarterDate(Year(SecondDate), DatePart("q", SecondDate), True)

        Case "nextqtr"
          'next qtr - second date is the last date of next quarter (except if this is Q4, then it is Q1 #Year + 1#)
          '          - first date is the first date of that quarter
          SecondDate = GetQuarterDate(Year(Now), DatePart("q", Now) + 1, False)
          FirstDate = GetQuarterDate(Year(SecondDate), DatePart("q", SecondDate), True)

        Case "ytd"
          'YTD - first date is the first day of this year, second date is today's date
          SecondDate = Format(Now, "MM/dd/yyyy")
          FirstDate = Format(DateSerial(Year(SecondDate), 1, 1), "MM/dd/yyyy")

        Case "lastyear"
          'last year
          SecondDate = Format(DateSerial(Year(Now) - 1, 12, 31), "MM/dd/yyyy")
          FirstDate = Format(DateSerial(Year(SecondDate), 1, 1), "MM/dd/yyyy")

        Case "nextyear"
          'next year
          SecondDate = Format(DateSerial(Year(Now) + 1, 12, 31), "MM/dd/yyyy")
          FirstDate = Format(DateSerial(Year(SecondDate), 1, 1), "MM/dd/yyyy")
      End Select

    Catch exp As Exception
      DisplayError(exp, True)
    Finally
      ' Both dates must parse. If the Try block failed or no keyword matched, the strings stay
      ' empty and "" is returned.
      If IsDate(FirstDate) AndAlso IsDate(SecondDate) Then
        If ForEnglish Then
          WhereClause = "Between " & String.Format(gcDate, CDate(FirstDate)) & " And " & String.Format(gcDate, CDate(SecondDate))
        Else
          ' When called from GenerateWhereClause, DBName is already the wrapped field, so both
          ' ends compare against the truncated date.
          WhereClause = "(" & DBName & " >= " & ConfigureValue(DataType, FirstDate, Additional, ForCRW) & " And " & DBName & " <= " & ConfigureValue(DataType, SecondDate, Additional, ForCRW) & ") "
        End If
      End If

      CheckSpecialDateRange = WhereClause
    End Try

  End Function
  ''' <summary>
  ''' Returns the first or last day of a quarter as MM/dd/yyyy. Quarter 0 means quarter 4 of the
  ''' previous year, and quarter 5 means quarter 1 of the next year.
  ''' </summary>
  Public Shared Function GetQuarterDate(ByVal Year As Long, ByVal QTR As Integer, ByVal FirstDay As Boolean) As String
    '    1     2     3     4
    ' Jan - Mar, Apr - Jun, Jul - Sep, Oct - Dec

    Dim myDate As Date

    Try
      'Adjust for Q0 and Q5
      If QTR = 0 Then
        QTR = 4
        Year = Year - 1
      ElseIf QTR = 5 Then
        QTR = 1
        Year = Year + 1
      End If

      Select Case QTR
        Case 1
          If FirstDay Then
            myDate = DateSerial(CInt(Year), 1, 1)
          Else
            myDate = DateSerial(CInt(Year), 3, 31)
          End If

        Case 2
          If FirstDay Then
            myDate = DateSerial(CInt(Year), 4, 1)
          Else
            myDate = DateSerial(CInt(Year), 6, 30)
          End If

        Case 3
          If FirstDay Then
            myDate = DateSerial(CInt(Year), 7, 1)
          Else
            myDate = DateSerial(CInt(Year), 9, 30)
          End If

        Case 4
          If FirstDay Then
            myDate = DateSerial(CInt(Year), 10, 1)
          Else
            myDate = DateSerial(CInt(Year), 12, 31)
          End If

        Case Else
          ' The exception is caught below and only displayed, so the Finally block formats the
          ' default Date value.
          Throw New ApplicationException("Error Decoding Quarter - " & QTR)
      End Select

    Catch exp As Exception
      DisplayError(exp, True)
    Finally
      GetQuarterDate = Format(myDate, "MM/dd/yyyy")
    End Try

  End Function
  ''' <summary>
  ''' Only date fields are changed; every other type returns the field unchanged.
  ''' </summary>
  Public Shared Function ConfigureDBField(ByVal DataType As modSearchField.SearchFieldDataType, ByVal DBField As String, ByVal ForCRW As Boolean) As String

    Dim myField As String = ""

    Try
      Select Case DataType
        Case modSearchField.SearchFieldDataType.DateField
          If ForCRW Then
            myField = "DateValue(" & DBField & ")"
          Else
            If MyUtils.GlobalVars.mIsMSAccessDB Then
              ' On Access, only the entereddate and modifieddate fields (case-insensitive) are
              ' wrapped to strip their time; other date fields are compared as stored.
              If DBField.ToLower = "entereddate" OrElse DBField.ToLower = "modifieddate" Then
                myField = "DateValue(" & DBField & ") "
              Else
                myField = DBField
              End If
            Else
              ' Style 101 converts to mm/dd/yyyy text and back, which removes the time of day.
              myField = "CONVERT(datetime, CONVERT(varchar, " & DBField & ", 101)) "
            End If
          End If

        Case modSearchField.SearchFieldDataType.NumericField
          myField = DBField

        Case modSearchField.SearchFieldDataType.TextField
          myField = DBField

        Case modSearchField.SearchFieldDataType.YesNoField
          myField = DBField

        Case Else
          myField = DBField
          ' The field is still returned unchanged after the message.
          MsgBox("New Search Field Data Type - " & DataType.ToString())
      End Select

    Catch exp As Exception
      Throw
    End Try

    Return myField

  End Function
  ''' <summary>
  ''' SearchType here is display text such as "Equal To", not the enum. The text is matched exactly,
  ''' including case.
  ''' </summary>
  Public Shared Function GenerateSelectionString(ByVal DataType As modSearchField.SearchFieldDataType, ByVal DisplayName As String, ByVal SearchType As String, ByVal Value1 As String, ByVal Value2 As String, ByVal Additional As String) As String

    Dim SelectString As String = ""

    Try
      ' ForEnglish is True and DBName is unused here. For example, DisplayName "Order Date" with
      ' "mtd" gives "Order Date Between" followed by the month's first day, "And" and today.
      SelectString = CheckSpecialDateRange(DataType, "", Value1, False, True, Additional)
      If Not SelectString = "" Then
        SelectString = DisplayName & " " & SelectString
      Else
        SelectString = DisplayName & " " & SearchType & " "

        Select Case SearchType
          Case "Equal To", "Not Equal To", "Less Than", "Less Than Or Equal To", "Greater Than", _
            "Greater Than Or Equal To", "Starts With", "Contains"
            SelectString = SelectString & TranslateSpecialSelectValues(DataType, Value1)

          Case "Between", "Not Between"
            SelectString = SelectString & TranslateSpecialSelectValues(DataType, Value1) & " And " & TranslateSpecialSelectValues(DataType, Value2)

          ' Blank tests need no value, since the search type text already says what is meant.
          Case "Is Blank"
          Case "Is Not Blank"
          Case "Is One Of"
            SelectString = SelectString & TranslateSpecialSelectValues(DataType, Value1)
          Case Else
            MsgBox("New Search Type - " & SearchType)
        End Select

      End If

      ' A trailing space is appended so that several descriptions can be joined directly.
      SelectString = SelectString & " "

    Catch exp As Exception
      Throw
    End Try

    Return SelectString

  End Function
End Class
