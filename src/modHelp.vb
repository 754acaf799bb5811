' Shows help text in a message box for the help button that was clicked. DisplayHelp picks the
' text from the button's control name and passes any extra information on to the matching builder;
' each builder returns a fixed string joined with vbCr and vbCrLf breaks. Import help depends on
' the import format name that the caller passes in. An empty string from a builder means nothing
' is shown, and any exception along the way goes to DisplayError.
Imports SeltaNia.MyExceptions

Module modHelp

    ''' <summary>
    ''' AddlInfo is read only by the import help button, where it must be the import format name as
    ''' shown to the user; other buttons ignore it.
    ''' </summary>
    Public Sub DisplayHelp(ByVal sender As Object, Optional ByVal AddlInfo As String = "")

        Dim ControlName As String = ""
        Dim HelpString As String = ""

        Try

            ' A sender that is not a Control throws InvalidCastException here, which the Catch
            ' hands to DisplayError.
            ControlName = DirectCast(sender, System.Windows.Forms.Control).Name

            ' Matching is on the exact, case-sensitive control name, so renaming a help button on
            ' a form breaks its help until this list is changed.
            Select Case ControlName

                Case = "butImportActivityHelp"
                    HelpString = GetImportHelp(AddlInfo)

                Case = "butAdjustActivityHelp"
                    HelpString = GetActivityAdjustmentHelp()

                Case = "butDashboardFinancialCustomizeHelp"
                    HelpString = GetDashboardFinancialCustomizeHelp()

                ' An unknown button gets this notice with the control name; HelpString stays
                ' empty, so the second message box below is not shown.
                Case Else

                    MsgBox("Help Button Not Configured - " & ControlName)

            End Select

            ' An empty result, for example an import format that is not listed, shows nothing
            ' rather than an empty box.
            If HelpString <> "" Then MsgBox(HelpString, MsgBoxStyle.Information, gMsgTitle)

        Catch ex As Exception

            DisplayError(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Returns the field list for one import format, or an empty string for any other format name.
    ''' </summary>
    Private Function GetImportHelp(ByVal Format As String) As String

        Dim HelpString As String = ""

        ' Lower-casing makes the match case-insensitive, e.g. "CSV (Generic)" matches the first
        ' case; a null Format throws here and ends in DisplayHelp's Catch.
        Select Case Format.ToLower

            ' Only this generic format describes columns the user can reorder or omit; each of the
            ' others lists a fixed field order.
            Case = "csv (generic)"

                HelpString = "This format imports from Comma Separated Values files. You may control which order the fields are read from the file or which fields are expected in the file by configuring the columns in the list. The fields are:" & vbCrLf & vbCrLf & _
                             "Client ID # - This can be left blank if Client Name is provided " & vbCr & _
                             "Client First - This can be left blank if Client ID # is provided " & vbCr & _
                             "Client Middle" & vbCr & _
                             "Client Last - This can be left blank if Client ID # is provided " & vbCr & _
                             "Provider ID" & vbCr & _
                             "Activity Date" & vbCr & _
                             "Start Time" & vbCr & _
                             "End Time" & vbCr & _
                             "Activity ID" & vbCr & _
                             "Activity Amount - This will either be the Minutes, Item Count, or Flat Rate Price based on the Activity ID Type" & vbCr & _
                             "External Note" & vbCr & _
                             "Internal Note"

            ' This text also lists the ID fields that are added to each imported row and can be
            ' edited before activities are added.
            Case = "bizlog"

                HelpString = "This format imports from Comma Separated Values files created by the BizLog application. Which fields are read and in which order may not be modified. The fields are:" & vbCrLf & vbCrLf & _
                             "Call Date - BELNEREN Activity Date " & vbCr & _
                             "Call Number - Ignored " & vbCr & _
                             "Call Type - Ignored" & vbCr & _
                             "Duration - BELNEREN Activity Minutes " & vbCr & _
                             "Reason - Ignored" & vbCr & _
                             "Client - BELNEREN Client Name" & vbCr & _
                             "Notes - BELNEREN Activity External Note" & vbCr & _
                             "Subject - BELNEREN Activity Internal Note" & vbCr & vbCr & _
                             "These fields are added by BELNEREN and may be updated by user before adding activities into Activity Log: " & vbCrLf & vbCrLf & _
                             "Client ID #" & vbCr & _
                             "Provider ID" & vbCr & _
                             "Activity ID #" & vbCr

            ' Here the file's Value maps to the activity fee and its Account maps to the client
            ' name.
            Case = "cashbook (softmimo)"

                HelpString = "This format imports from Comma Separated Values files created by the SoftMimo Cashbook application. Which fields are read and in which order may not be modified. The fields are:" & vbCrLf & vbCrLf & _
                             "Transaction ID - Ignored " & vbCr & _
                             "Income Category - Ignored " & vbCr & _
                             "Expense Category - Ignored" & vbCr & _
                             "Value - BELNEREN Activity Fee " & vbCr & _
                             "Type - Ignored" & vbCr & _
                             "Payer - Ignored" & vbCr & _
                             "Payee - Ignored" & vbCr & _
                             "Account - BELNEREN Client Name" & vbCr & _
                             "Date - BELNEREN Activity Date" & vbCr & _
                             "Time - Ignored" & vbCr & _
                             "Remarks - BELNEREN Activity External Note" & vbCr & _
                             "These fields are added by BELNEREN and may be updated by user before adding activities into Activity Log: " & vbCrLf & vbCrLf & _
                             "Client ID #" & vbCr & _
                             "Provider ID" & vbCr & _
                             "Activity ID #" & vbCr

            ' Here Task maps to the activity ID and Working Hours to the activity minutes, so no
            ' extra Activity ID field is listed.
            Case = "timetracker (softmimo)"

                HelpString = "This format imports from Comma Separated Values files created by the BizLog application. Which fields are read and in which order may not be modified. The fields are:" & vbCrLf & vbCrLf & _
                             "Time ID - Ignored " & vbCr & _
                             "Client - BELNEREN Client Name" & vbCr & _
                             "Project - Ignored" & vbCr & _
                             "Task - BELNEREN Activity ID" & vbCr & _
                             "Break Hours - Ignored" & vbCr & _
                             "Working Hours - BELNEREN Activity Minutes " & vbCr & _
                             "Hourly Rate - Ignored" & vbCr & _
                             "Amount - Ignored" & vbCr & _
                             "Time Type - Ignored" & vbCr & _
                             "Start Time - BELNEREN Activity Date" & vbCr & _
                             "End Time - Ignored" & vbCr & _
                             "Notes - BELNEREN Activity External Note" & vbCr & _
                             "These fields are added by BELNEREN and may be updated by user before adding activities into Activity Log: " & vbCrLf & vbCrLf & _
                             "Client ID #" & vbCr & _
                             "Provider ID" & vbCr

            ' Here Mileage maps to the item count and the trip start date to the activity date.
            Case = "cashbook mileage (softmimo)"

                HelpString = "This format imports from Comma Separated Values files created by the SoftMimo Cashbook application. Which fields are read and in which order may not be modified. The fields are:" & vbCrLf & vbCrLf & _
                             "Trip ID - Ignored " & vbCr & _
                             "Vehicle - Ignored " & vbCr & _
                             "Trip Start Odometer - Ignored" & vbCr & _
                             "Trip Stop Odometer - Ignored" & vbCr & _
                             "Mileage - BELNEREN # Items " & vbCr & _
                             "Reimbursement Rate - Ignored" & vbCr & _
                             "Fuel Toll and other Fees - Ignored" & vbCr & _
                             "Reimbursement Value - Ignored" & vbCr & _
                             "Trip Type - Ignored" & vbCr & _
                             "Account - BELNEREN Client Name" & vbCr & _
                             "Trip Start Date - BELNEREN Activity Date" & vbCr & _
                             "Trip Start Time - Ignored" & vbCr & _
                             "Trip Stop Date - Ignored" & vbCr & _
                             "Trip Stop Time - Ignored" & vbCr & _
                             "Payer - Ignored" & vbCr & _
                             "Itenary - Ignored" & vbCr & _
                             "Note - BELNEREN Activity Iternal Note" & vbCr & _
                             "These fields are added by BELNEREN and may be updated by user before adding activities into Activity Log: " & vbCrLf & vbCrLf & _
                             "Client ID #" & vbCr & _
                             "Provider ID" & vbCr & _
                             "Activity ID #" & vbCr

        End Select

        Return HelpString

    End Function

    ''' <summary>
    ''' Returns fixed text for the activity adjustment screen; the merging rules it lists are only
    ''' described here, not enforced.
    ''' </summary>
    Private Function GetActivityAdjustmentHelp() As String

        Dim HelpString As String = ""

        ' The steps use vbCrLf breaks while several later notes use vbCr, so line spacing in the
        ' box is uneven.
        HelpString = "This module allows for the merging of Activities of less than 'Mins Per Units' minutes together into 1 activity to be billed to client. The basic process is as follows: " & vbCrLf & _
                     "1) Select Appropriate Date" & vbCrLf & _
                     "2) Preview Changes to ensure they are correct before updating BELNEREN" & vbCrLf & _
                     "3) Save Changes which updates Activities in the Activity Log" & vbCrLf & _
                     vbCrLf & _
                     "General Notes " & vbCrLf & _
                     "When the Activities are first displayed, if the Activity has 'Mins Per Units' specified or more minutes, or has 0 minutes or it's Balance <> Fee or it's Fee = $0, then it will be marked red with a strik-through and ignored. " & vbCrLf & _
                     "All other Activities will be displayed normally and checked. You may choose to uncheck any Activity but will not be allowed to check any 'red' activity. " & vbCrLf & _
                     "The Preview will display in blue any Activities which will be modified and their 'New Minutes' value will be displayed. " & vbCr & _
                     "The Save will then display in green each saved activity. " & vbCr & _
                     "Each Modified Activity will have the appropriate Audit Trail records entered. " & vbCr & _
                     "Each Modified Activity will have it's ImportBatchKey set to Date-Time it was modified." & vbCrLf & vbCrLf & _
                     "Rules For Determining Merging:" & vbCrLf & _
                     "1) Anything over 1 unit is never zeroed out" & vbCrLf & _
                     "2) Anything zeroed out must be going forward, and not backward, to avoid the 4 hour issue" & vbCrLf & _
                     "3) Anything zeroed out must be within 'Timespan' minutes of the unit it is being zeroed out into." & vbCr & _
                     "4) Lowering should not occur." & vbCrLf & _
                     "5) Units from different days cannot be zeroed out into each other (this rule is normally upheld by the 'Timespan' minutes rule)" & vbCrLf & _
                     "6) Activities of a higher per unit price can't be zeored out into a lower per unit price activity. Therefor, a lower per unit price activity may be 'ignored' if the next available activity is of a higher unit price."

        Return HelpString

    End Function

    ''' <summary>
    ''' Returns fixed text on how the financial dashboard reacts to edits of interval ending days.
    ''' </summary>
    Private Function GetDashboardFinancialCustomizeHelp() As String

        Dim HelpString As String = ""

        HelpString = "Notes on modifying Intervals: " & vbCrLf & _
                     "1) Changes are applied after you leave the Ending Day field" & vbCrLf & _
                     "2) If you provide an ending day for the last interval, then a new interval will be created with no ending day" & vbCrLf & _
                     "3) If you remove the ending day from an interval, then all the following intervals will be removed" & vbCrLf & _
                     "4) If you change the length of an interval, then all following intervals will be recreated with new length"

        Return HelpString

    End Function

End Module
