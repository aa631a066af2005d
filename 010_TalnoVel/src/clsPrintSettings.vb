''' <summary>
''' Holds page and font choices for the cost-tracking reports and turns text into small RTF
''' fragments styled by those choices. SetPaperToStandard maps a paper name to width and height in
''' inches. The rtfReportString overloads fill in any missing arguments from the stored font name
''' and size, with Regular style, right alignment and black as defaults. They all end in the
''' six-argument version, which escapes the text through CleanUpInput and wraps it in a complete RTF
''' document. rtfPercentageString formats a number as a gray percentage through the same path.
''' </summary>
Public Class clsPrintSettings

  Private m_boolPaperIsPortrait As Boolean = True 'True=Portrait, False=Landscape
  ''' <summary>
  ''' These defaults match the A4 case of SetPaperToStandard, in inches.
  ''' </summary>
  Private m_singPaperHeightInches As Single = 11.7
  Private m_singPaperWidthInches As Single = 8.3
  Private m_strFontName As String

  Private m_intFontSize As Integer
  Private m_strPaperSize As String = "A4"

  'Single PP
  Private m_strSinglePPKey As String

  'SetStandard
  Public Sub SetPaperToStandard(ByVal strStand As String)
    ' An unknown name is still stored as the paper name but keeps the previous width and height.
    ' Each listed size has width below height (A3 is 11.7 by 16.5), and orientation is held
    ' separately in PaperIsPortrait.
    m_strPaperSize = strStand
    Select Case strStand
      Case "A3"
        m_singPaperWidthInches = 11.7
        m_singPaperHeightInches = 16.5
      Case "A4"
        m_singPaperWidthInches = 8.3
        m_singPaperHeightInches = 11.7
      Case "A5"
        m_singPaperWidthInches = 5.8
        m_singPaperHeightInches = 8.3
      Case "A6"
        m_singPaperWidthInches = 4.1
        m_singPaperHeightInches = 5.8
    End Select
  End Sub

  Public Property FontName() As String
    Get
      Return m_strFontName
    End Get
    Set(ByVal Value As String)
      m_strFontName = Value
    End Set
  End Property

  Public Property FontSize() As Integer
    Get
      Return m_intFontSize
    End Get
    Set(ByVal Value As Integer)
      m_intFontSize = Value
    End Set
  End Property

  Public ReadOnly Property reportFont() As System.Drawing.Font
    Get
      ' Ignores FontName and FontSize and builds a new Arial 8 font on every read. Font is
      ' disposable, so each returned object belongs to the caller.
      Return New System.Drawing.Font(New Drawing.FontFamily("Arial"), 8)
    End Get
  End Property

  Public Property PaperIsPortrait() As Boolean
    Get
      Return m_boolPaperIsPortrait
    End Get
    Set(ByVal Value As Boolean)
      m_boolPaperIsPortrait = Value
    End Set
  End Property

  Public Property PaperWidth() As Single
    Get
      Return m_singPaperWidthInches
    End Get
    Set(ByVal Value As Single)
      m_singPaperWidthInches = Value
    End Set

  End Property

  Public Property PaperHeight() As Single
    Get
      Return m_singPaperHeightInches
    End Get
    Set(ByVal Value As Single)
      m_singPaperHeightInches = Value
    End Set
  End Property

  Public ReadOnly Property PapeName() As String
    Get
      Return m_strPaperSize
    End Get
  End Property

  'Single PP Key
  Public Property SinglePP() As String
    Get
      Return m_strSinglePPKey
    End Get
    Set(ByVal Value As String)
      m_strSinglePPKey = Value
    End Set
  End Property

  Public Enum FontAlign
    Left
    Centre
    Right
    Justified
  End Enum

  ''' <summary>
  ''' Uses the stored font name and size, Regular style, right alignment and black.
  ''' </summary>
  Public Function rtfReportString(ByVal strTextToDisplay As String) As String

    'When its used alone all other settings apply
    Return rtfReportString(strTextToDisplay, m_strFontName, m_intFontSize, _
                           Drawing.FontStyle.Regular, FontAlign.Right, Drawing.Color.Black)

  End Function

  Public Function rtfReportString(ByVal strTextToDisplay As String, ByVal fontColor As Drawing.Color) As String

    'When its used alone all other settings apply
    Return rtfReportString(strTextToDisplay, m_strFontName, m_intFontSize, _
                           Drawing.FontStyle.Regular, FontAlign.Right, fontColor)

  End Function


  Public Function rtfReportString(ByVal strTextToDisplay As String, ByVal fontSettings As Drawing.FontStyle, ByVal fontAlignment As FontAlign, ByVal fontColour As Drawing.Color) As String
    Return rtfReportString(strTextToDisplay, m_strFontName, m_intFontSize, _
                           fontSettings, fontAlignment, fontColour)
  End Function


  Public Function rtfReportString(ByVal strTextToDisplay As String, ByVal fontSettings As Drawing.FontStyle, ByVal fontAlignment As FontAlign) As String
    Return rtfReportString(strTextToDisplay, m_strFontName, m_intFontSize, _
                           fontSettings, fontAlignment, Drawing.Color.Black)
  End Function

  Public Function rtfReportString(ByVal strTextToDisplay As String, ByVal intFontSize As Integer, ByVal fontSettings As Drawing.FontStyle, ByVal fontAlignment As FontAlign, ByVal fontColour As Drawing.Color) As String
    Return rtfReportString(strTextToDisplay, m_strFontName, intFontSize, _
                           fontSettings, fontAlignment, fontColour)
  End Function

  ''' <summary>
  ''' Returns one self-contained RTF document with a single font and one colour. Each overload ends
  ''' here.
  ''' </summary>
  Public Function rtfReportString(ByVal strTextToDisplay As String, ByVal strFontName As String, ByVal intFontSize As Integer, ByVal fontSettings As Drawing.FontStyle, ByVal fontAlignment As FontAlign, ByVal fontColour As Drawing.Color) As String

    Dim strSuper As String = ""
    Dim strClose As String = ""

    ' Escaping happens before the text is joined to the markup, so user braces and backslashes
    ' cannot end the document early.
    strTextToDisplay = CleanUpInput(strTextToDisplay)

    Dim strRTF As String
    strRTF = "{\rtf1\ansi\ansicpg1252\deff0\deflang2057" 'NOTE use all \ sequences since thats what Word uses

    'Font Table
    strRTF = strRTF & "{\fonttbl{\f0\fcharset0 " & strFontName & ";}}"

    'Colour Table
    Dim strColourTable As String = "\red#R\green#G\blue#B;"
    ' Color.Gray, for example, gives "\red128\green128\blue128;".
    strColourTable = strColourTable.Replace("#R", fontColour.R.ToString)
    strColourTable = strColourTable.Replace("#G", fontColour.G.ToString)
    strColourTable = strColourTable.Replace("#B", fontColour.B.ToString)
    ' The ";" right after \colortbl leaves entry 0 empty as the automatic colour, so the requested
    ' colour is entry 1, which \cf1 selects below.
    strRTF = strRTF & "{\colortbl;" & strColourTable & "}"

    ' Each control word ends in a space so it cannot run into the text that follows. Values
    ' outside the enum fall back to left alignment.
    Select Case fontAlignment
      Case clsPrintSettings.FontAlign.Centre
        strSuper = strSuper & "\qc "
      Case clsPrintSettings.FontAlign.Justified
        strSuper = strSuper & "\qj "
      Case clsPrintSettings.FontAlign.Right
        strSuper = strSuper & "\qr "
      Case clsPrintSettings.FontAlign.Left
        strSuper = strSuper & "\ql "
      Case Else
        strSuper = strSuper & "\ql "
    End Select

    ' FontStyle is a flag set, so styles combine. Bold Or Italic opens with "\b \i " and closes
    ' with "\b0 \i0 ".
    If (fontSettings And Drawing.FontStyle.Bold) = Drawing.FontStyle.Bold Then
      strSuper = strSuper & "\b "
      strClose = strClose & "\b0 "
    End If

    If (fontSettings And Drawing.FontStyle.Italic) = Drawing.FontStyle.Italic Then
      strSuper = strSuper & "\i "
      strClose = strClose & "\i0 "
    End If

    If (fontSettings And Drawing.FontStyle.Underline) = Drawing.FontStyle.Underline Then
      strSuper = strSuper & "\ul "
      strClose = strClose & "\ul0 "
    End If

    If (fontSettings And Drawing.FontStyle.Strikeout) = Drawing.FontStyle.Strikeout Then
      strSuper = strSuper & "\strike "
      strClose = strClose & "\strike0 "
    End If

    ' RTF font size is in half-points, so size 8 becomes "\fs16".
    strRTF = strRTF & "\viewkind4\pard\f0\cf1\fs" & CType(intFontSize * 2, String) & strSuper & strTextToDisplay
    strRTF = strRTF & strClose & "}"

    Return strRTF

  End Function

  Private Function CleanUpInput(ByVal inText As String) As String

    ' In Visual Basic, Nothing also compares equal to "", so a null input returns an empty string.
    If inText = "" Then
      Return ""
    End If

    'http://www.fmprc.gov.cn/greenposter/en/dkkj/63464.htm
    'Order is important!
    inText = inText.Replace("\", "\\")
    ' Backslashes are doubled on the line above before braces are escaped, so the backslashes
    ' added here and below are not doubled again.
    inText = inText.Replace("{", "\{")
    inText = inText.Replace("}", "\}")
    ' Typographic single quotes become plain apostrophes, which need no escape.
    inText = inText.Replace("‘", "'")
    inText = inText.Replace("’", "'")
    inText = inText.Replace("–", "\endash ")
    ' These become code-page 1252 hex escapes, matching the \ansicpg1252 header written by
    ' rtfReportString.
    inText = inText.Replace("€", "\'80")
    inText = inText.Replace("™", "\'99")
    Return inText

  End Function

  Public Function rtfPercentageString(ByVal dblPercentage As Double)

    Dim intPercentage As Integer
    ' For a Double operand, the \ operator first converts to Long, rounding to the nearest whole
    ' number with ties to even. So 12.7 gives 13 and 12.5 gives 12.
    intPercentage = dblPercentage \ 1

    'Round up if >=5 decimal
    If intPercentage < 99 Then

      If dblPercentage Mod 1 >= 5 Then
        intPercentage = intPercentage + 1
      End If

    End If


    ' Goes through the colour overload, so the percentage is right-aligned and regular in the
    ' stored font and size.
    Return rtfReportString(intPercentage.ToString & "%", Drawing.Color.Gray)

  End Function

End Class
