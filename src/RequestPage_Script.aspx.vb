' Builds a pipe-delimited string from fixed field values when Button1 is clicked, hashes it with
' SHA-1 into lowercase hex, and stores the result in hdnToken. An MD5 helper that outputs decimal
' digits sits alongside.
Imports System.Security.Cryptography
Imports System.Text
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.IO


Partial Class RequestPage_Script
    Inherits System.Web.UI.Page


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

    Private Function GetMD5HashData(data As String) As String

        'create new instance of md5
        Dim md5 As MD5 = MD5.Create()

        'convert the input text to array of bytes
        Dim hashData As Byte() = md5.ComputeHash(Encoding.[Default].GetBytes(data))

        'create new instance of StringBuilder to save hashed data
        Dim returnValue As StringBuilder = New StringBuilder()

        'loop for each byte and add it to StringBuilder
        Dim i = 0

        ' Each byte is written as its decimal value with no padding or separator, so bytes 5 and
        ' 200 give "5200" and the output length varies.
        While i <= hashData.Length - 1
            returnValue.Append(hashData(i).ToString())
            i = i + 1
        End While

        Return returnValue.ToString()
    End Function
	
	
	 Function getSHA1Hash(ByVal strToHash As String) As String
        Dim sha1Obj As New System.Security.Cryptography.SHA1CryptoServiceProvider

        Dim bytesToHash() As Byte

        ' ASCII encoding turns any character outside 0-127 into '?', so such input hashes the same
        ' as the string with question marks.
        bytesToHash = System.Text.Encoding.ASCII.GetBytes(strToHash)

        bytesToHash = sha1Obj.ComputeHash(bytesToHash)

        Dim strResult As String = ""

        For Each b As Byte In bytesToHash

            ' "x2" gives two lowercase hex digits per byte, so byte 10 becomes "0a" and the
            ' 20-byte digest always yields 40 characters.
            strResult += b.ToString("x2")

        Next

        Return strResult
    End Function


    Protected Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim merCode As String = "MERCHANT_CODE"
        Dim resReferenceNo As String = "1122018111418"
        Dim amount As String = "1.00"
        Dim resMessage As String = ""
        Dim transactionDateTime As String = "1122018111418"
        Dim consumerMobileNo As String = "9000000000"
        Dim consumerEmailId As String = "sample.user@mail.example "
        Dim campaignStartDate As String = "01-12-2018"
        Dim campaignEndDate As String = "01-12-2018"
        Dim policyMaxValue As String = "10.00"
        Dim currencyCode As String = "INR"
        Dim consumerData As String = ""
        Dim consumerAccountNo As String = "consumerData.cardNumber"
        Dim resAdditionalInfo1 As String = ""
        Dim resAdditionalInfo2 As String = ""
        Dim resAdditionalInfo3 As String = ""
        Dim authStatus As String = "SALT_KEY"

        ' Fields join in this fixed order, and empty values stay as empty slots. The "||" after
        ' consumerAccountNo adds one extra empty field, so any change in order, value or separator
        ' changes the token.
        Dim str As String = "" & merCode & "|" & resReferenceNo & "|" & amount & "|" & resMessage & "|" & transactionDateTime & "|" & consumerMobileNo & "|" & consumerEmailId & "|" & campaignStartDate & "|" & campaignEndDate & "|" & policyMaxValue & "|" & currencyCode & "|" & consumerData & "|" & consumerAccountNo & "||" & resAdditionalInfo1 & "|" & resAdditionalInfo2 & "|" & resAdditionalInfo3 & "|" & authStatus & ""

        Dim Token As String = getSHA1Hash(str)


        ' Only the hash is kept on the page, not the joined string.
        hdnToken.Value = Token
    End Sub
End Class
