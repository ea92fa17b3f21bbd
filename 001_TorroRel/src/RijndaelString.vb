Imports System.Security.Cryptography
Imports System.IO
Imports System.Text
Imports System.Convert
Imports System.Collections.Generic

Public Class RijndaelString
    Dim strEncrypted As String
    Dim strPassPhrase As String    'phrase used to create the encrypted string and the key
    Dim LinkStr As String
    Dim password As Byte() = Encoding.ASCII.GetBytes("KEY_PLACEHOLDER") '15 chars
    Dim IV As Byte() = Encoding.ASCII.GetBytes("IV_PLACEHOLDER16")

    Public Sub New()
    End Sub

    Public Function Encrypt(ByVal StrToEncrypt As String) As String

        Dim plain As Byte() = Encoding.UTF8.GetBytes(StrToEncrypt)
        Dim rijndael As New RijndaelManaged()
        Dim transform As ICryptoTransform = rijndael.CreateEncryptor(password, IV)
        Dim enc As New MemoryStream()
        Dim encStream As New CryptoStream(enc, transform, CryptoStreamMode.Write)


        'Transform with the stream
        encStream.Write(plain, 0, plain.Length)
        encStream.FlushFinalBlock()

        'Return the converted data
        Return Convert.ToBase64String(enc.ToArray())

    End Function

    Public Function EncryptVariablesForQuerystring(ByVal StrToEncrypt As String) As String
        Return Me.Encrypt("time=" & DateTime.Now.ToLongTimeString & "&" & StrToEncrypt & "&date=" & DateTime.Now.ToShortDateString)
    End Function

    Public Function DecryptToString(ByVal StrToDecrypt As String) As String


        StrToDecrypt = Replace(StrToDecrypt, " ", "+")
        Dim encryptedByteArray As Byte() = Convert.FromBase64String(StrToDecrypt)

        Dim rijndael As New RijndaelManaged()
        Dim transform As ICryptoTransform = rijndael.CreateDecryptor(password, IV)
        Dim enc As New MemoryStream()
        Dim encStream As New CryptoStream(enc, transform, CryptoStreamMode.Write)


        'Transform with the stream
        encStream.Write(encryptedByteArray, 0, encryptedByteArray.Length)
        encStream.FlushFinalBlock()

        'Return the converted data
        Return Encoding.UTF8.GetString(enc.ToArray())
    End Function
    Public Function DecryptToStringDictionary(ByVal StrToDecrypt As String) As Dictionary(Of String, String)
        Dim DecryptedString As String
        DecryptedString = DecryptToString(StrToDecrypt)
        'the variable string has ampersands seperating it, but each key value is delimited with an equals sign

        Dim retVal As New Dictionary(Of String, String)
        Dim strKey, strValue As String
        Dim strVarVals As Array = Split(DecryptedString, "&")
        For nIndex As Integer = 0 To UBound(strVarVals)
            Dim varval As Array

            varval = Split(CStr(strVarVals(nIndex)), "=", 2)
            If UBound(varval) > 0 Then
                strKey = varval(0).ToString()
                strValue = varval(1).ToString()

                retVal(strKey) = strValue

            End If


        Next

        Return retVal

    End Function

    Public Function VariableFromEncryptedString(ByVal StrToDecrypt As String, ByVal VariableName As String) As Integer
        Dim dict As New Dictionary(Of String, String)
        dict = DecryptToStringDictionary(StrToDecrypt)

        Return dict(VariableName)
    End Function

    Public Function DaysOld(ByVal StrToDecrypt As String) As Integer
        Dim dict As New Dictionary(Of String, String)
        dict = DecryptToStringDictionary(StrToDecrypt)
        Dim strDate = dict.Item("date")
        Dim DateCreated As Date
        Date.TryParse(strDate, DateCreated)
        Return Date.Now.Subtract(DateCreated).Days
    End Function


End Class
