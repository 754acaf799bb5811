Imports Microsoft.Office.Interop

Namespace MyUtils

    Friend Class MyWord

        ''' <summary>
        ''' The text travels through the clipboard in both directions, so earlier clipboard contents
        ''' are lost.
        ''' </summary>
        Shared Sub CheckSpelling(ByRef RTFText As String)
            'This does NOT work with the free Office Primary Interop assemblies
            Dim objApp As Word.Application = Nothing
            Dim objdoc As Word._Document = Nothing
            Dim objErrors As Word.ProofreadingErrors = Nothing
            Try

                objApp = New Word.Application()
                objApp.Visible = False
                objdoc = objApp.Documents.Add

                Clipboard.SetData(DataFormats.Rtf, RTFText)
                objdoc.Range(0, 0).Paste()

                ' Word is shown minimized because the spelling dialog needs a visible instance.
                objApp.WindowState = Word.WdWindowState.wdWindowStateMinimize
                objApp.Visible = True
                objApp.Activate()


                objErrors = objdoc.SpellingErrors

                objdoc.CheckSpelling()
                ' Count - 1 leaves out the document's final paragraph mark.
                objdoc.Range(0, objdoc.Characters.Count - 1).Copy()
                RTFText = CStr(Clipboard.GetData(DataFormats.Rtf))
            Catch ex As Exception
                DisplayError(ex, True)
            Finally
                objdoc = Nothing
                objErrors = Nothing

                If Not objApp Is Nothing Then 'Closing Word directly from the task manager is the only way
                    'I could get Word to go away without this code. 
                    objApp.Quit(False)
                    objApp = Nothing
                End If

            End Try

        End Sub

        ''' <summary>
        ''' This writes the PDF beside the source, so "C:\x\report.docx" gives "C:\x\report.pdf". On
        ''' failure the error is shown and a path ending in ".pdf" is still returned, though that
        ''' file may not exist.
        ''' </summary>
        Shared Function ConvertToPDF(ByRef FilePath As String) As String

            Dim objapp As Word.Application = Nothing
            Dim objDoc As Word._Document = Nothing
            Dim I As Integer = 0
            Dim PDFPath As String = ""


            I = 0

            Try
                objapp = New Word.Application()
                objapp.Visible = False

                'Open Document
                ' Assign return value to our variable.

                objDoc = objapp.Documents.Open(FilePath)

                'Strip any extensions off
                I = FilePath.ToLower.IndexOf(".docx")
                If I > 0 Then
                    PDFPath = FilePath.Remove(I, 5)
                Else
                    I = FilePath.ToLower.IndexOf(".doc")

                    If I > 0 Then
                        PDFPath = FilePath.Remove(I, 4)
                    Else
                        I = FilePath.ToLower.IndexOf(".rtf")
                        If I > 0 Then
                            PDFPath = FilePath.Remove(I, 4)
                        Else
                            Throw New ApplicationException("Unable To Convert Following File To PDF: " & vbCrLf & FilePath)
                        End If

                    End If
                End If

                objDoc.SaveAs(PDFPath, Word.WdSaveFormat.wdFormatPDF)

                'Good idea to release the word object as soon as possible
 
            Catch ex As Exception
                DisplayError(ex, True)
            
            Finally
                objDoc = Nothing
                If Not objapp Is Nothing Then

                    objapp.Quit(False)
                    objapp = Nothing
                End If
            End Try

            Return PDFPath & ".pdf"

        End Function

        ''' <summary>
        ''' Copies the document's text, formatting kept, to the clipboard so that it can be pasted
        ''' into a mail body.
        ''' </summary>
        Shared Sub CopyToClipBoard(ByRef FilePath As String)
            Dim objapp As Word.Application = Nothing
            Dim objDoc As Word._Document = Nothing
            Try
                objapp = New Word.Application()
                objapp.Visible = False
                objDoc = objapp.Documents.Open(FilePath)
                objDoc.Range(0, objDoc.Characters.Count - 1).Copy()
            Catch ex As Exception
                DisplayError(ex, True)
            Finally
                objDoc = Nothing
                If Not objapp Is Nothing Then objapp.Quit(False)
            End Try
        End Sub

        ''' <summary>
        ''' Word stays running and visible with no Quit, so the user owns the window.
        ''' </summary>
        Shared Sub OpenDocument(ByRef FilePath As String)
            Dim objapp As Word.Application = Nothing
            Dim objDoc As Word._Document = Nothing
            Try
                objapp = New Word.Application()

                objapp.Documents.Open(FilePath)
                objapp.Visible = True

                objapp.Activate()
            Catch ex As Exception
                DisplayError(ex, True)
            Finally
                'Keep the object alive so the user can work with it.This is open,
                '   NOT a PDF
            End Try

        End Sub

    End Class

End Namespace
