Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Security.Cryptography
Imports System.Security.Permissions
Imports ALROTRA.Util

''' <summary>
''' Callers linking to this class must be strong-named with this public key, or the link demand
''' fails.
''' </summary>
<StrongNameIdentityPermission(SecurityAction.LinkDemand, _
  PublicKey:="0x00240000048000009400000006020000002400005253413100040000" + _
  "010001009599E87C561C224E6284FD73D2ABC95D210E2974961F1BB10B0BD444BF" + _
  "4963B84BE36B43692B1511515B63E50B16B36F315E53D0AD08B4AD61DE7EB9CF4C9" + _
  "716965438D5321885CEDABA8D346740460AF15B0A85829FE688AE083AB17324F95" + _
  "2BB3834105AE698C8B0CF2CDF1DED1BACBBE0B6BBB70D16FA0E6D06438F412EE1")> _
Public Class RegInfo

    Public Product As String
    Public OrderNo As String
    Public Customer As String
    Public NumUsers As Integer
    Public LicenseCode As String

    ''' <summary>
    ''' Fills the fields from license XML, then validates them, throwing ApplicationException for a
    ''' wrong document or code. The root must be the document's first child, so text beginning with
    ''' an XML declaration or comment is rejected.
    ''' </summary>
    Public Sub Load(ByVal info As String)
        If info.IndexOf("QuickCodeLicense") = -1 Then
            Throw New ApplicationException("Not a QuickCode License")
        End If

        Dim strReader As StringReader = New StringReader(info)
        Dim xmlReader As XmlTextReader = New XmlTextReader(strReader)
        xmlReader.XmlResolver = Nothing
        Dim doc As XmlDocument = New XmlDocument()
        doc.Load(xmlReader)

        Dim root As XmlNode = doc.FirstChild
        If root Is Nothing OrElse root.Name <> "QuickCodeLicense" Then
            Throw New ApplicationException("Not a QuickCode License")
        End If

        ' A missing element makes SelectSingleNode return Nothing, and reading InnerText throws.
        ' CInt throws on a non-numeric NumUsers.
        Product = root.SelectSingleNode("Product").InnerText
        OrderNo = root.SelectSingleNode("OrderNo").InnerText
        Customer = root.SelectSingleNode("Customer").InnerText
        NumUsers = CInt(root.SelectSingleNode("NumUsers").InnerText)
        LicenseCode = root.SelectSingleNode("LicenseCode").InnerText

        Validate()
    End Sub

    Private Function PlainText() As String
        Return OrderNo & "," & Customer & "," & NumUsers
    End Function

    Private Sub Validate()
        Dim separator As String = ","
        ' Joins the fields in order: Product "P", OrderNo "7", Customer "C" and NumUsers 5 give
        ' "P,7,C,5".
        Dim plainTextValue As String = String.Join(separator, New String() {Product, OrderNo, Customer, NumUsers})

		Dim rsa As RSACryptoServiceProvider = New RSACryptoServiceProvider

        Dim hashValue() As Byte = Hash(plainTextValue)
        ' LicenseCode must be Base64, or this throws a FormatException.
        Dim toverify() As Byte = Convert.FromBase64String(LicenseCode)
        ' False selects PKCS#1 v1.5 padding rather than OAEP.
        Dim verified() As Byte = CreateRSACryptoServiceProvider().Decrypt(toverify, False)

        ' Valid only when the bytes recovered from the code match the hash in length and in every
        ' byte.
        Dim ok As Boolean = verified.Length = hashValue.Length
        If ok Then
            For i As Integer = 0 To hashValue.Length - 1
                If hashValue(i) <> verified(i) Then
                    ok = False
                End If
            Next
        End If
        If Not ok Then
            Throw New ApplicationException("Invalid license code")
        End If
    End Sub

    Public Shared Sub ValidateRegistrationInfo(ByVal info As String)
        Dim regInfo As RegInfo = New RegInfo
        regInfo.Load(info)
    End Sub

    ''' <summary>
    ''' Turns any exception from loading or validating into False.
    ''' </summary>
    Public Shared Function IsRegInfoValid(ByVal info As String) As Boolean
        Try
            ValidateRegistrationInfo(info)
        Catch
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Builds the provider from key XML read from the embedded QuickCodeLib.publickey.xml resource.
    ''' </summary>
    Private Function CreateRSACryptoServiceProvider() As RSACryptoServiceProvider
		Dim rsa As RSACryptoServiceProvider = New RSACryptoServiceProvider

        Dim stream As StreamReader
        Dim publickey As String
        stream = New StreamReader(ResourceUtil.GetResourceStream("QuickCodeLib.publickey.xml"))
        publickey = stream.ReadToEnd()
        stream.Close()
        rsa.FromXmlString(publickey)

        Return rsa
    End Function

    ''' <summary>
    ''' Returns the SHA-1 of the string's UTF-16 little-endian bytes, a 20-byte result.
    ''' </summary>
    Private Function Hash(ByVal input As String) As Byte()
        Dim hashAlg As HashAlgorithm = HashAlgorithm.Create("SHA1")
        Dim data() As Byte = New UnicodeEncoding().GetBytes(input)
        Dim result() As Byte = hashAlg.ComputeHash(data)

        Return result
    End Function

End Class
