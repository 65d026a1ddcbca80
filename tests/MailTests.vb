Imports System.IO
Imports System.Xml.Serialization
Imports ValbeRel

Public Class MailTests
    <Fact>
    Public Sub SerializedMessageBecomesAMailMessage()
        Dim serializer As New XmlSerializer(GetType(SrvMailMessage))
        Dim text As New StringWriter()
        serializer.Serialize(text, New SrvMailMessage("to@example.com", "Invoice", "<b>Due</b>", True))
        ' The message first makes an XML round trip, so ToMail is tested on what XmlSerializer
        ' restores. That also needs the public parameterless constructor used below.
        Dim message As SrvMailMessage = CType(serializer.Deserialize(New StringReader(text.ToString())), SrvMailMessage)

        Dim mail As Net.Mail.MailMessage = message.ToMail("from@example.com")
        Assert.Equal("from@example.com", mail.From.Address)
        Assert.Equal("to@example.com", mail.To(0).Address)
        Assert.Equal("Invoice", mail.Subject)
        Assert.Equal("<b>Due</b>", mail.Body)
        Assert.True(mail.IsBodyHtml)
    End Sub

    <Fact>
    Public Sub EmptyMailToThrows()
        ' ThrowsAny also accepts subtypes of ArgumentException, such as ArgumentNullException.
        Assert.ThrowsAny(Of ArgumentException)(Function() New SrvMailMessage().ToMail("from@example.com"))
    End Sub
End Class
