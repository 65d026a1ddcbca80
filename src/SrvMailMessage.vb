Imports System.Xml.Serialization
Imports System.Net.Mail

''' <summary>
''' Plain data object for a mail. The parameterless constructor and the read/write properties let
''' XmlSerializer round-trip it.
''' </summary>
<XmlInclude(GetType(SrvMailMessage))> _
Public Class SrvMailMessage
    Private _MailTo As String
    Public Property MailTo() As String
        Get
            Return _MailTo
        End Get
        Set(ByVal value As String)
            _MailTo = value
        End Set
    End Property

    Private _Subject As String
    Public Property Subject() As String
        Get
            Return _Subject
        End Get
        Set(ByVal value As String)
            _Subject = value
        End Set
    End Property
    Private _IsFormatHtml As Boolean
    Public Property IsFormatHtml() As Boolean
        Get
            Return _IsFormatHtml
        End Get
        Set(ByVal value As Boolean)
            _IsFormatHtml = value
        End Set
    End Property
    Private _Body As String
    Public Property Body() As String
        Get
            Return _Body
        End Get
        Set(ByVal value As String)
            _Body = value
        End Set
    End Property
    Private _LanguageCode As String
    Public Property LanguageCode() As String
        Get
            Return _LanguageCode
        End Get
        Set(ByVal value As String)
            _LanguageCode = value
        End Set
    End Property
    ''' <summary>
    ''' Neither constructor sets LanguageCode.
    ''' </summary>
    Public Sub New(ByVal MailTo As String, ByVal Subject As String, ByVal Body As String, _
                    ByVal isFormatHTML As Boolean)
        _MailTo = MailTo
        _Subject = Subject
        _Body = Body
        _IsFormatHtml = isFormatHTML
    End Sub
    Public Sub New()
        ' Fields start as empty strings rather than Nothing.
        _MailTo = String.Empty
        _Subject = String.Empty
        _Body = String.Empty
        _IsFormatHtml = False
    End Sub
    Public Function ToMail(ByVal mailFrom As String) As System.Net.Mail.MailMessage
        ' The constructor parses both addresses, so an empty or malformed MailTo throws here;
        ' MailTo may hold several comma-separated addresses.
        Dim mail As New System.Net.Mail.MailMessage(mailFrom, MailTo)

        mail.Body = Body
        ' IsFormatHtml decides whether clients render Body as HTML or as plain text.
        mail.IsBodyHtml = IsFormatHtml
        ' From is set again from the same string, replacing the address the constructor parsed.
        mail.From = New MailAddress(mailFrom)
        mail.Subject = Subject

        ToMail = mail
    End Function
End Class
