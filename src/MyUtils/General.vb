Namespace MyUtils
Friend Class General

#Region " Conversion "

    ''' <summary>
    ''' Returns true if a string contains Y
    ''' </summary>
    ''' <param name="Value">String</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Shared Function CBoolY(ByVal Value As String) As Boolean
        Try
            ' Matches a "y" of either case anywhere in the text, so "Yes", "y" and also "Only" all
            ' return True.
            If Value.ToLower.IndexOf("y") >= 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Returns a string (X or empty) based on the boolean value
    ''' True = X and False is empty string
    ''' </summary>
    ''' <param name="Value">Boolean</param>
    ''' <returns>X or Empty String</returns>
    ''' <remarks></remarks>
    Public Shared Function CBoolX(ByVal Value As Boolean) As String
        Try
            If Value Then
                Return "X"
            Else
                Return ""
            End If
        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

#End Region

#Region " General - Application Related "

    ''' <summary>
    ''' Returns the App Name without the Version Number
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function AppName() As String
        Try
            ' Keeps the text before the first "."; if there is none, or it is the first character,
            ' the whole text is returned.
            Dim pos As Int16 = My.Application.ToString.IndexOf(".")
            If pos > 0 Then
                Return My.Application.ToString.Substring(0, pos)
            Else
                Return My.Application.ToString
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Create a folder if it does not exist
    ''' Can be used for local and network drive
    ''' </summary>
    ''' <param name="FolderName">Must be setup as \\{path}\{Folder Name} or {Drive}:\{Folder Name}</param>
    ''' <remarks></remarks>
    Public Shared Sub CreateFolder(ByVal FolderName As String)
        Try
            If Not My.Computer.FileSystem.DirectoryExists(FolderName) Then
                ' Creates any missing parent folders too; an existing folder is left untouched.
                My.Computer.FileSystem.CreateDirectory(FolderName)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This function determines if a previous instance of this process is already running.
    ''' This function is simply making a call to GetProcessesByName() and checking the result.
    ''' </summary>
    ''' <returns>Return True if the process is already running.</returns>
    Public Shared Function PrevInstance() As Boolean
        ' The returned array also contains this process, so an upper bound above 0 means at least
        ' one other process with the same name. Matching is by process name only.
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

    ''' <summary>
    ''' Replace the ' with '' in text to allow SQL to work
    ''' </summary>
    ''' <param name="Value">The Phrase to be Formatted - Ex: Angel's Bar</param>
    ''' <returns>Angel''s Bar</returns>
    ''' <remarks></remarks>
    Public Shared Function EncodeQuote(ByVal Value As String) As String
        Try
            ' Doubles each quote for use inside an SQL string literal; the surrounding quotes are
            ' not added.
            Return Value.Replace("'", "''")
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Converts CamelCase to SeparatedCase, NumberLook to Number Look, breaking apart capitalized words
    ''' </summary>
    ''' <param name="Value">The Phrase to be Formatted - Ex: ElementID or NewYork or P_Name or PName</param>
    ''' <param name="RemovePrefix">Leave false to keep the first letter lowercase. Set to True to remove the first lowercase if more than one ex: TRCtoxCardCustomer --> ToxCardCustomer and Tpicl_key --> picl_key</param>
    ''' <returns>Element ID or New York or P_Name or P Name</returns>
    ''' <remarks>Must parse fields one by one:Fname__Lname or Fname_Lname__ will not parse correctly</remarks>
    Public Shared Function ParseByCase(ByVal Value As String, Optional ByVal RemovePrefix As Boolean = False) As String
        Dim NewVal As String = ""
        Try
            ' Text that is all lowercase or all uppercase is returned unchanged, so "ID" stays
            ' "ID".
            If Value.ToLower = Value Or Value.ToUpper = Value Then
                NewVal = Value
            Else
                For Each Letter As Char In Value
                    ' With RemovePrefix, lowercase letters are skipped until the first capital,
                    ' because NewVal stays empty until then: "trcName" gives "Name". Digits and
                    ' "_" count as lowercase here, since Char.ToLower leaves them unchanged.
                    If RemovePrefix And NewVal = "" And Letter = Char.ToLower(Letter) Then
                        'Do nothing because it found a lowercase letter in the beginning
                    Else
                        If Letter = Char.ToLower(Letter) Then
                            NewVal += Letter
                        Else
                            ' Every capital starts a new word, including runs of capitals: "PName"
                            ' becomes "P Name" and "ElementID" becomes "Element I D".
                            NewVal += " " & Letter
                        End If
                    End If
                Next
            End If

            ' Runs after the split, so a pair of underscores between words becomes " & ".
            NewVal = NewVal.Replace("__", " & ") 'can use a different delimiter here
            ' Rejoins the "I D" produced by splitting "ID": "Element I D" becomes "Element ID".
            NewVal = NewVal.Replace(" I D", " ID")
            Return NewVal.Trim()
        Catch ex As Exception
            Throw
        End Try
    End Function


#Region " Parsing Strings "

    ''' <summary>
    ''' Convert a String Value to a Number
    ''' </summary>
    ''' <param name="StrVal">String</param>
    ''' <returns>Double</returns>
    ''' <remarks></remarks>
    Public Shared Function Value(ByVal StrVal As String) As Double
        Try
            ' Non-numeric text, empty text and Nothing give 0 instead of an error.
            If IsNumeric(StrVal) Then
                Return CDbl(StrVal)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Parse a Text Value and return it as a Double or Return 0 if Fail
    ''' </summary>
    ''' <param name="Text">String</param>
    ''' <returns>Decimal</returns>
    ''' <remarks></remarks>
    Public Shared Function GetValue(ByVal Text As String) As Decimal
        Try
            ' Only "$" is removed. Any parse failure returns 0, so 0 cannot be told apart from bad
            ' input; Nothing also gives 0.
            If Text = "" Then Return 0
            Return CDec(Text.Replace("$", ""))
        Catch ex As Exception
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Parse a Text Value and return it as a Double or Return 0 if Fail
    ''' </summary>
    ''' <param name="TextCtrl">Textbox</param>
    ''' <returns>Decimal</returns>
    ''' <remarks></remarks>
    Public Shared Function GetValue(ByVal TextCtrl As TextBox) As Decimal
        Try
            If TextCtrl.Text = "" Then Return 0
            ' Same rules as the string overload; a Nothing control also returns 0 through the
            ' catch.
            Return CDec(TextCtrl.Text.Replace("$", ""))
        Catch ex As Exception
            Return 0
        End Try
    End Function

#End Region

#Region " Formatting "

    ''' <summary>
    ''' Supply a value to the Text property of the TextBox. Then sets the Mask and returns the value as a string.
    ''' Default Format (###) ###-####
    ''' </summary>
    ''' <param name="Text">String to evaluate</param>
    ''' <param name="Format">Specify the Format. Use ### for digits</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FormatString(ByVal Text As String, Optional ByVal Format As String = "(###) ###-####") As String
        Dim NewString As String = ""
        ' One control is created on the first call and reused on every later call, so Mask must be
        ' set each time.
        Static MaskTextBox As New MaskedTextBox
        Try
            ' Blank input returns an empty string, not the original text.
            If Text.Trim = "" Then Exit Try
            MaskTextBox.Mask = Format
            MaskTextBox.Text = Text
            ' The masked text includes the literals: "5550001234" with the default mask gives
            ' "(555) 000-1234".
            NewString = MaskTextBox.Text
        Catch ex As Exception
            modErrorHandler.DisplayError(ex, True)
            ' After the error is shown, the input is returned unchanged.
            NewString = Text
        Finally

        End Try
        Return NewString
    End Function

    ''' <summary>
    ''' Format Age Out - 26yr 5m
    ''' </summary>
    ''' <param name="Birthdate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FormatAge(ByVal Birthdate As String) As String
        Dim NewString As String = ""
        Dim intYears As Int32 = 0
        Dim intMonths As Int32 = 0
        Dim datCurrentBirthday As Date = Nothing
        Try
            If IsDate(Birthdate) Then
                ' DateDiff counts calendar year boundaries crossed, not full years. If this year's
                ' birthday is still ahead, the count is one too high, and the next lines correct
                ' it.
                intYears = DateDiff("yyyy", Birthdate, Now)
                datCurrentBirthday = DateAdd("yyyy", intYears, Birthdate)
                If datCurrentBirthday > Now Then
                    intYears -= 1
                    datCurrentBirthday = DateAdd("yyyy", intYears, Birthdate)
                End If
                ' DateDiff counts month boundaries, so the count is one too high while this
                ' month's anniversary is still ahead: an anniversary on the 25th, measured on the
                ' 2nd of the next month, gives 0m. With 0 months the result keeps a trailing space,
                ' e.g. "23yr ". A non-date gives "".
                intMonths = DateDiff("M", datCurrentBirthday, Now)
                If DateAdd("M", intMonths, datCurrentBirthday) > Now Then intMonths -= 1
                NewString = intYears.ToString & "yr "
                If intMonths > 0 Then
                    NewString += intMonths.ToString & "m"
                End If
            End If
        Catch ex As Exception
            modErrorHandler.DisplayError(ex, True)
        End Try
        Return NewString
    End Function

    ''' <summary>
    ''' Format a Decimal 12.53000 --> 12.53 and .00 --> 0
    ''' </summary>
    ''' <param name="Value">Decimal Value to Format and Convert back to String</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Shared Function FormatDecimal(ByVal Value As Decimal) As String
        Dim NewString As String = ""
        Try
            ' Decimal keeps its scale, so 12.53000 prints with its zeros. Only "." is treated as
            ' the separator; text without one comes back unchanged.
            If Value.ToString.Contains(".") Then
                NewString = System.Text.RegularExpressions.Regex.Replace(Value.ToString, "0+$", String.Empty)
                If NewString.Trim = "" Then
                    NewString = "0"
                ElseIf NewString.Substring(NewString.Length - 1, 1) = "." Then
                    ' Here the only "." is the trailing one: 5.00 becomes "5." and then "5", and
                    ' 0.00 becomes "0".
                    NewString = NewString.Replace(".", "")
                End If
            Else
                NewString = Value
            End If
        Catch ex As Exception
            modErrorHandler.DisplayError(ex, True)
        End Try
        Return NewString
    End Function

    ''' <summary>
    ''' Remove all non alphanumeric characters
    ''' </summary>
    ''' <param name="Text">String</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CleanString(ByVal Text As String, Optional ByVal ReplaceChar As String = "") As String
        Dim NewString As String = ""
        Try
            ' Whitespace is kept and only ASCII letters and digits survive. Each other character
            ' is replaced by ReplaceChar, so "a-b" with "_" gives "a_b".
            NewString = System.Text.RegularExpressions.Regex.Replace(Text, "[^a-zA-Z0-9\s]", ReplaceChar)
        Catch ex As Exception
            modErrorHandler.DisplayError(ex, True)
            NewString = Text
        Finally

        End Try
        Return NewString
    End Function

    ''' <summary>
    ''' Change the string format, both TitleCase or UpperCase are useful.
    ''' </summary>
    ''' <param name="Text">Text to change</param>
    ''' <param name="NewCase">New case format</param>
    ''' <param name="CharLenToIgnore">Words of this length or shorter are left unchanged</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FormatStringCase(ByVal Text As String, ByVal NewCase As StringCaseFormat, Optional ByVal CharLenToIgnore As Int16 = 2) As String
        Dim sString() As String = Nothing
        Dim NewString As String = ""
        Try
            ' Blank text, Nothing and None are returned as given. Splitting on spaces collapses
            ' runs of spaces to one. Words no longer than CharLenToIgnore are kept as is, so with
            ' the default of 2 and title case "of the BIG apple" gives "of The Big Apple".
            If Not String.IsNullOrWhiteSpace(Text) AndAlso NewCase <> StringCaseFormat.None Then
                sString = Text.Split(" ".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                For Each TextPart As String In sString
                    If TextPart.Length > CharLenToIgnore Then
                        ' NewCase is passed straight to StrConv, so its values must be valid
                        ' VbStrConv values.
                        NewString += StrConv(TextPart, NewCase) & " "
                    Else
                        NewString += TextPart & " "
                    End If
                Next
            Else
                NewString = Text
            End If
        Catch ex As Exception
            modErrorHandler.DisplayError(ex, True)
            NewString = Text
        Finally

        End Try
        ' Removes the space added after the last word.
        Return NewString.TrimEnd
    End Function

#End Region

#Region " Dates "

    ''' <summary>
    ''' Get the Begin or End date for the main time choices: Last Month, This Month, Last Quarter, This Quarter, Last Year and This Year
    ''' </summary>
    ''' <param name="Selection">The period to use</param>
    ''' <param name="ReturnEndingValue">Set to True to get the Ending Date to the choice selected, False for beginning</param>
    ''' <returns>Date</returns>
    ''' <remarks></remarks>
    Public Shared Function GetCalendarDate(ByVal Selection As CalendarDateSelection, ByVal ReturnEndingValue As Boolean) As Date
        ' Month choices keep the current time of day, while quarter and year choices from
        ' DateSerial are at midnight. End values are the last day itself, not the end of that day.
        ' On error the current date and time is returned.
        Dim RetDate As Date = Now
        Try
            Select Case Selection
                Case CalendarDateSelection.LastMonth
                    ' Going back by today's day number lands on the last day of the previous
                    ' month, e.g. from the 15th of March to the last day of February. The next
                    ' line then steps back to the 1st.
                    RetDate = Now.AddDays(0 - Now.Day)
                    If Not ReturnEndingValue Then RetDate = RetDate.AddDays(0 - RetDate.Day + 1)
                Case CalendarDateSelection.ThisMonth
                    RetDate = Now.AddDays(0 - Now.Day + 1)
                    ' The first of the month plus one month, minus one day, gives the last day
                    ' whatever the month's length.
                    If ReturnEndingValue Then RetDate = RetDate.AddMonths(1).AddDays(-1)
                Case CalendarDateSelection.LastQuarter
                    ' Quarter 1 is January to March. In quarter 1 the last quarter is October to
                    ' December of the previous year.
                    Select Case DatePart(DateInterval.Quarter, Now)
                        Case 1
                            If ReturnEndingValue Then
                                RetDate = DateSerial(Now.Year - 1, 12, 31)
                            Else
                                RetDate = DateSerial(Now.Year - 1, 10, 1)
                            End If
                        Case 2
                            If ReturnEndingValue Then
                                RetDate = DateSerial(Now.Year, 3, 31)
                            Else
                                RetDate = DateSerial(Now.Year, 1, 1)
                            End If
                        Case 3
                            If ReturnEndingValue Then
                                RetDate = DateSerial(Now.Year, 6, 30)
                            Else
                                RetDate = DateSerial(Now.Year, 4, 1)
                            End If
                        Case 4
                            If ReturnEndingValue Then
                                RetDate = DateSerial(Now.Year, 9, 30)
                            Else
                                RetDate = DateSerial(Now.Year, 7, 1)
                            End If
                    End Select
                Case CalendarDateSelection.ThisQuarter
                    Select Case DatePart(DateInterval.Quarter, Now)
                        Case 1
                            If ReturnEndingValue Then
                                RetDate = DateSerial(Now.Year, 3, 31)
                            Else
                                RetDate = DateSerial(Now.Year, 1, 1)
                            End If
                        Case 2
                            If ReturnEndingValue Then
                                RetDate = DateSerial(Now.Year, 6, 30)
                            Else
                                RetDate = DateSerial(Now.Year, 4, 1)
                            End If
                        Case 3
                            If ReturnEndingValue Then
                                RetDate = DateSerial(Now.Year, 9, 30)
                            Else
                                RetDate = DateSerial(Now.Year, 7, 1)
                            End If
                        Case 4
                            If ReturnEndingValue Then
                                RetDate = DateSerial(Now.Year, 12, 31)
                            Else
                                RetDate = DateSerial(Now.Year, 10, 1)
                            End If
                    End Select
                Case CalendarDateSelection.LastYear
                    If ReturnEndingValue Then
                        RetDate = DateSerial(Now.Year - 1, 12, 31)
                    Else
                        RetDate = DateSerial(Now.Year - 1, 1, 1)
                    End If
                Case CalendarDateSelection.ThisYear
                    If ReturnEndingValue Then
                        RetDate = DateSerial(Now.Year, 12, 31)
                    Else
                        RetDate = DateSerial(Now.Year, 1, 1)
                    End If
            End Select
        Catch ex As Exception
            modErrorHandler.DisplayError(ex, True)
        End Try
        Return RetDate
    End Function

#End Region

#Region " Assembly Files "

#End Region

#Region " IniFile "

    Public Class OldMethods
        ''' <summary>
        ''' Add/Remove a slash `\` at the end of the path
        ''' </summary>
        ''' <param name="Path">String | Ex: `C:\MyFolder\MyPath`</param>
        ''' <param name="AddSlash">Boolean | True to Add `\` or False to remove</param>
        ''' <returns>String - Ex: `C:\MyFolder\MyPath\`</returns>
        ''' <remarks></remarks>
        Public Shared Function AddRemoveSlash(ByVal Path As String, ByVal AddSlash As Boolean) As String
            Try
                Dim NewPath As String = Path.Trim
                ' An empty or blank Path throws here, and the error is rethrown.
                Dim HasSlash As Boolean = NewPath.Substring(NewPath.Length - 1, 1) = "\"
                If AddSlash And Not HasSlash Then
                    NewPath = NewPath & "\"
                ElseIf Not AddSlash And HasSlash Then
                    NewPath = NewPath.Substring(0, NewPath.Length - 1)
                Else
                    'Leave NewPath as it.
                End If
                Return NewPath
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Create a File list in a File Path using a File Pattern
        ''' </summary>
        ''' <param name="FilePattern">&quot;*.ini&quot;</param>
        ''' <param name="FilePath">&quot;c:\my files\&quot;</param>
        ''' <param name="FileList">String Array to Hold the File List</param>
        ''' <remarks></remarks>
        Public Shared Sub CreateFileList(ByVal FilePattern As String, ByVal FilePath As String, ByRef FileList() As String)
            On Error GoTo CreateFileListErr
            Dim Counter As Int32
            Dim FileName As String
            Dim TempPath As String
            Dim TempFilePattern As String
            ' Index 0 is never filled: names start at index 1, so the upper bound equals the file
            ' count.
            ReDim FileList(0)

            TempPath = AddRemoveSlash(FilePath, True)
            TempFilePattern = TempPath & FilePattern
            ' Dir$ with a pattern starts the search and Dir() with no arguments returns the next
            ' match. Only file names are returned, without the path. vbNormal leaves out hidden,
            ' system and folder entries.
            FileName = Dir$(PathName:=TempFilePattern, Attributes:=vbNormal)
            Do While Not (FileName Is Nothing) AndAlso (FileName.Trim.Length > 0)
                ReDim Preserve FileList(FileList.GetUpperBound(0) + 1)
                ' Names are stored in proper case, not as they are on disk.
                FileList(FileList.GetUpperBound(0)) = StrConv(FileName, VbStrConv.ProperCase)
                FileName = Dir()
            Loop
            Exit Sub

CreateFileListErr:
            ' On error the list becomes two entries, with the message at index 1.
            ReDim FileList(1)
            FileList(1) = "VB Error " & CStr(Err.Number)
        End Sub

        ''' <summary>Check if a Letter or Not
        ''' </summary>
        ''' <param name="Value">Character | Ex: `a`</param>
        ''' <returns>Boolean</returns>
        ''' <remarks></remarks>
        Public Shared Function IsLetter(ByVal Value As String) As Boolean
            ' Under binary comparison, these bounds are the characters just outside A-Z and a-z. A
            ' longer string is compared as a whole, so "Ab" also passes.
            If (Value > "@" AndAlso Value < "[") OrElse (Value > "`" AndAlso Value < "{") Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Remove All Non-Alphanumeric Characters
        ''' </summary>
        ''' <param name="Value">String | Ex: `#'$%'#^'$%#^%#`</param>
        ''' <returns>String | Ex: `1234567890ABCDEFGHIJKLMNOPQRSTUVWXYZABCDEFGHIJKLMNOPQRSTUVWXYZ`</returns>
        ''' <remarks></remarks>
        Public Shared Function RemoveAll(ByVal Value As String) As String
            Dim Counter As Integer
            Dim StrPhone As String = ""
            Try
                For Counter = 0 To Value.Length - 1
                    If IsNumeric(Value.Substring(Counter, 1)) OrElse IsLetter(Value.Substring(Counter, 1)) Then StrPhone += Value.Substring(Counter, 1)
                Next
                Return StrPhone
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Set the MEB Phone Using MRN Number
        ''' </summary>
        ''' <param name="Value">String</param>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Shared Function SetMEBPhone(ByVal Value As String) As String
            If Value.Trim.Length = 0 Then Return ""
            ' Non-alphanumerics are removed and the result is left-padded with spaces to 10
            ' characters. Longer values are not cut: "12-34" gives six spaces then "1234".
            Return RemoveAll(Value).PadLeft(10)
        End Function

        ''' <summary>Get the Application Folder of an Application
        ''' </summary>
        ''' <returns>String</returns>
        ''' <remarks>Use Application.ExecutablePath and returns only its folder, C:\Programs\MyApplication\</remarks>
        Public Shared Function GetAppFolder() As String
            Dim AppFolder As String = ""
            Dim Position As Short
            Try
                AppFolder = Application.ExecutablePath
                Position = CShort(AppFolder.LastIndexOf("\"))
                If Position > 0 Then 'Get Position of Last \
                    ' Position + 1 keeps the trailing backslash. Without a backslash after the
                    ' first character, the full path is returned.
                    AppFolder = AppFolder.Substring(0, Position + 1)
                End If

            Catch ex As Exception
                Throw
            Finally
                ' Set in Finally so the return value is assigned even when the error is rethrown.
                GetAppFolder = AppFolder
            End Try
        End Function

        ''' <summary>Read the Contents of an IniFile
        ''' </summary>
        ''' <param name="IniFilePath">String | Path to Ini File</param>
        ''' <param name="MyEventLog">EventLog | To Log Errors</param>
        ''' <returns>String Array</returns>
        ''' <remarks></remarks>
        Public Shared Function ReadIniFile(ByVal IniFilePath As String, ByVal DefaultValue As String, Optional ByVal MyEventLog As System.Diagnostics.EventLog = Nothing) As String()
            Dim IniFileReader As System.IO.StreamReader = Nothing
            Dim IniFileWriter As System.IO.StreamWriter = Nothing
            Dim InfoLine As String = ""
            Dim RetArray() As String = Nothing
            Try
                ' On first use the file is created holding DefaultValue, so the call returns
                ' DefaultValue split.
                If Not My.Computer.FileSystem.FileExists(IniFilePath) Then 'Create an IniFile if not present
                    IniFileWriter = IO.File.CreateText(IniFilePath)
                    IniFileWriter.WriteLine(DefaultValue)
                    IniFileWriter.Close()
                End If
                'Read the contents of the File into a StreamReader
                'Split the InfoLine around | -- Return the resulting RetArray
                IniFileReader = New IO.StreamReader(IniFilePath)
                ' Only the first line is read. An empty file makes ReadLine return Nothing, the
                ' split then fails, and the function returns Nothing after showing the error.
                InfoLine = IniFileReader.ReadLine
                IniFileReader.Close()
                ' "a|b||c" gives four entries, including an empty one.
                RetArray = InfoLine.Split(CChar("|"))
            Catch ex As Exception
                modErrorHandler.DisplayError(ex, MyEventLog, True, False)
            Finally
                ReadIniFile = RetArray
                ' Disposing here also releases the streams when an error skipped Close.
                DotNetUtils.DisposeObject(IniFileWriter)
                DotNetUtils.DisposeObject(IniFileReader)
            End Try
        End Function

        ''' <summary>Write the NewValue to the Contents of an IniFile
        ''' </summary>
        ''' <param name="IniFilePath">String | Path to Ini File</param>
        ''' <param name="NewValue">String | New value to add to IniFile</param>
        ''' <param name="MyEventLog">EventLog | To Log Errors</param>
        ''' <remarks></remarks>
        Public Shared Sub WriteIniFile(ByVal IniFilePath As String, ByVal NewValue As String, Optional ByVal MyEventLog As System.Diagnostics.EventLog = Nothing)
            Dim IniFile As System.IO.StreamWriter = Nothing
            Try
                ' CreateText replaces the whole file; NewValue becomes the single line that
                ' ReadIniFile splits on "|".
                IniFile = IO.File.CreateText(IniFilePath)
                IniFile.WriteLine(NewValue)
                IniFile.Close()
            Catch ex As Exception
                modErrorHandler.DisplayError(ex, MyEventLog, True, False)
            Finally
                DotNetUtils.DisposeObject(IniFile)
            End Try
        End Sub

    End Class

#End Region

End Class
End Namespace
