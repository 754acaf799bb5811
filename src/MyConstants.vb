''' <summary>
''' Composite format strings for String.Format. In these formats "/" and ":" become the current
''' culture's date and time separators.
''' </summary>
Module MyConstants
    ' These constants are to be used only as Text Maks (NOT Format).
    Public Const gcCurrency As String = "{0:C}"
    Public Const gcDate As String = "{0:MM/dd/yyyy}"
    Public Const gcDateTime As String = "{0:MM/dd/yyyy HH:mm}"
    Public Const gcDateTimeSS As String = "{0:MM/dd/yyyy HH:mm:ss}"
    ''' <summary>
    ''' The file-name formats use hyphens, since ":" and "/" are not allowed in Windows file names.
    ''' </summary>
    Public Const gcDateTimeFileName As String = "{0:yyyy-MM-dd HH-mm}"
    Public Const gcDateFileName As String = "{0:yyyy-MM-dd}"
    Public Const gcTime As String = "{0:HH:mm}"

    ' Dialog options for Picture files'
    Public Const dlgPictures As String = "All Pictures (*.bmp;*.ico;*.rle;*.wmf;*.emf;*.gif;*.jpg)|*.bmp;*.ico;*.rle;*.wmf;*.emf;*.gif;*.jpg"
    ''' <summary>
    ''' Dialog filters are description|pattern pairs, with patterns separated by ";". Join several
    ''' filters with "|", for example dlgText &amp; "|" &amp; dlgAllFiles.
    ''' </summary>
    Public Const dlgBitmaps As String = "Bitmaps (*.bmp, *.dib)|*.bmp;*.dib"
    Public Const dlgGifImages As String = "GIF Images (*.gif)|*.gif"
    Public Const dlgJPEGImages As String = "JPEG Images (*.jpg)|*.jpg"
    Public Const dlgMetaFiles As String = "Metafiles (*.wmf, *.emf)|*.wmf;*.emf"
    Public Const dlgIcons As String = "Icons (*.ico, *.cur)|*.ico;*.cur"

    ' Dialog options for Document files'
    Public Const dlgAllWordDocs As String = "All Word Documents (*.doc;*.dot;*.htm;*.html;*.url;*.rtf;*.mht;*.mhtml)|*.doc;*.dot;*.htm;*.html;*.url;*.rtf;*.mht;*.mhtml"
    Public Const dlgWord As String = "Word Documents (*.doc, *.docx)|*.doc;*.docx"
    Public Const dlgExcel As String = "Microsoft Excel Worksheet (*.xls;*.xlw;*.xlsx)|*.xls;*.xlw;*.xlsx"
    Public Const dlgWrite As String = "Windows Write (*.wri)|*.wri"
    Public Const dlgText As String = "Text Files (*.txt)|*.txt"
    Public Const dlgRichText As String = "Rich Text Format (*.rtf)|*.rtf"

    ' Dialog options for Audio files'
    Public Const dlgAudio As String = "Audio File (*.wav;*.snd;*.au;*.aif;*.aifc;*.aiff;*.wma;*.mp3)|*.wav;*.snd;*.au;*.aif;*.aifc;*.aiff;*.wma;*.mp3"

    ' Dialog options for All Files
    Public Const dlgAllFiles As String = "All Files (*.*)|*.*"

    ' Dialog Options for Database files
    Public Const dlgXML As String = "XML Files (*.xml)|*.xml"
    Public Const dlgAccess As String = "MS Access DBs (*.mdb, *.accdb)|*.mdb;*.accdb"

    ' Dialog options for Document files'
    Public Const dlgPDF As String = "Adobe PDF (*.pdf)|*.pdf"
    Public Const dlgCSV As String = "Comma Separated Files (*.csv)|*.csv"

End Module
