' Application-wide helpers: writing one audit row for a change to an ActivityLog record, and hooks
' used when preparing Crystal reports. AddAuditRecord runs inside the caller's ODBC transaction on
' the shared gDBConnection and stamps the row with gUserID, so both must be set before it is
' called. Errors in these helpers are shown through DisplayError and are not thrown back to the
' caller.
Imports System.Data.Odbc
Imports SeltaNia.MyUtils
Imports System.Environment
Imports SeltaNia.MyExceptions
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Windows.Forms.ListView

Module modGlobal

    ''' <summary>
    ''' Appends one AuditLog row owned by the record whose GUID is ALGuid; it is written through
    ''' DBTrans, so it commits or rolls back with the caller's other changes.
    ''' </summary>
    Public Sub AddAuditRecord(ByVal ALGuid As String, ByVal Field As String, ByVal FieldType As Integer, ByVal Action As String, ByVal OriginalValue As String, ByVal NewValue As String, ByVal Note As String, ByVal DBTrans As OdbcTransaction)

        Dim adpAudit As OdbcDataAdapter = Nothing
        Dim tblAudit As New DataTable
        Dim drwAudit As DataRow = Nothing

        Try

            adpAudit = MyODBC.InitalizeAdapter(gDBConnection, "AuditLog", DBTrans, False, False, False, "")
            ' Filling the table first gives NewRow the AuditLog columns, so the new row can be
            ' built and inserted by Update.
            adpAudit.Fill(tblAudit)

            'Add a row
            drwAudit = tblAudit.NewRow
            drwAudit.Item("GUID") = System.Guid.NewGuid()
            ' Guid.Parse throws on a malformed ALGuid; that ends in the Catch, so no audit row is
            ' written and the caller carries on.
            drwAudit.Item("OwnerGUID") = System.Guid.Parse(ALGuid)
            drwAudit.Item("Table") = "ActivityLog"
            drwAudit.Item("Field") = Field
            drwAudit.Item("FieldType") = FieldType
            drwAudit.Item("Action") = Action
            drwAudit.Item("OriginalValue") = OriginalValue
            drwAudit.Item("NewValue") = NewValue
            drwAudit.Item("Note") = Note
            drwAudit.Item("EnteredUserID") = gUserID
            drwAudit.Item("DateEntered") = Now
            drwAudit.Item("OriginalNote") = ""
            drwAudit.Item("NewNote") = ""
            ' Guid.ToString gives the hyphenated form without braces, so these copies hold the
            ' same value wrapped in braces.
            drwAudit.Item("CRWGUID") = "{" & drwAudit.Item("GUID").ToString & "}"
            drwAudit.Item("CRWOwnerGUID") = "{" & drwAudit.Item("OwnerGUID").ToString & "}"

            tblAudit.Rows.Add(drwAudit)

            adpAudit.Update(tblAudit)
            tblAudit.Clear()

        Catch ex As Exception

            DisplayError(ex, True)

        Finally

            DotNetUtils.DisposeObject(adpAudit)

        End Try

    End Sub

    Public Sub MySetReportCommonFomulas(ByVal MyReport As ReportDocument, ByVal ReportName As String, ByVal UserName As String)

        Try

            With MyReport

                'If the Custom ReportGroupConn Field Exists then populate it
                Try
                    ' Any failure here, such as a report that has no DBConnStrCustom formula, is
                    ' ignored so that report still runs.
                    .DataDefinition.FormulaFields("DBConnStrCustom").Text = "Formula = """ & gDBConnection.ConnectionString & """"
                Catch ex As Exception
                    'Do Nothing
                End Try
            End With

        Catch ex As Exception

            DisplayError(ex, True)

        End Try

    End Sub

    Public Function MyTranslateSpecialValues(ByVal CodedValue As String, Optional ByVal ValueDesc As String = "") As String

        Return CodedValue

    End Function

    Public Sub MyLoadSearchCombo(ByVal Additional As String, ByRef CombValues As System.Windows.Forms.ComboBox)

    End Sub

    Public Sub MyCheckForParameterSubstitution(ByVal MyReport As ReportDocument, ByRef LVSearch As ListView)

    End Sub
    Public Function MyCheckEnabledKey(ByVal LVColumnEnabledKey As String) As Boolean

        Dim MyReturn As Boolean = False

        Return MyReturn


    End Function

End Module
