Imports System.IO
Imports System.Security
Imports System.Security.Cryptography
' Encryption Class. This class is used to Encrypt and Decrypt any 
' strings that are passed to it. It uses a 3DES algorythm
' TO USE:
'   Create a new instance of this class. When passing strings 
'   to it for Encryption, they should be accepted as return 
'   values as well. You do not pass strings ByRef. A sample 
'   implementation would be:
'       Private cryptographer As New Encryption
'       Dim strEncryptedValue As String
'       Dim strDecryptedValue As String
'         
'   and would be called like :
'       strEncryptedValue = cryptographer.Encrypt(strDecryptedValue)
'  and conversely...
'       strDecryptedValue = cryptographer.Decrypt(strEncryptedValue)
'       
Public Class Encryption
    ' Note: ByVal is not strictly necessary in the following
    ' declarations, since ByVal is the default. However, ByVal 
    ' is used here to make the declarations clearer.
    Public Function Encrypt(ByVal argArray() As Byte) As Byte()
        ' Create the cryptographer
        Dim DES As New System.Security.Cryptography.TripleDESCryptoServiceProvider
        ' Create the transformation to convert the plaintext password
        ' to the encrypted form (ciphertext)
        Dim transform As ICryptoTransform = DES.CreateEncryptor(bytekey, byteIVector)
        ' The work will be done in memory streams: within managed code
        Dim memStream As New MemoryStream
        ' Link the memory stream to the cryptographic transformation 
        ' stream (that will transform what is poured into it)
        Dim writeStream As New CryptoStream(memStream, transform, CryptoStreamMode.Write)
        ' Cryptographic transforms work on bytes -- here is the plaintext
        ' Return the plaintext in bytes to ciphertext bytes by pouring
        ' the plaintext bytes into the crypotstream
        writeStream.Write(argArray, 0, argArray.Length)
        ' Closing the stream will flush any remaining bytes
        ' So, flushed to the memorystream
        writeStream.FlushFinalBlock()
        ' Then, count defined, so here's what has been encrypted
        ' (in managed space)
        Dim encryptedString_bytes(memStream.Length - 1) As Byte
        ' Rewind the stream
        memStream.Position = 0
        ' Read the encryped data into a new byte array
        memStream.Read(encryptedString_bytes, 0, memStream.Length)
        ' Close up the crypotstream, clean things up
        writeStream.Close()
        Return encryptedString_bytes
    End Function
    Public Function Encrypt(ByVal argString As String) As String
        ' Convert the string passed into the function into its UTF-8
        ' bytes, which hold every character
        Dim arrString() As Byte = System.Text.Encoding.UTF8.GetBytes(argString)
        Dim i As Integer
        ' call the encryption routine passing the newly-populated
        ' array, and receiving the encrypted bytes in return
        '  NOTE: Since they are returned in a byte array, you 
        '  can't just convert them to a string as you'd expect, 
        '  you need to take each element and run them through the 
        '  ChrW() function
        Dim retVals() As Byte = Encrypt(arrString)
        ' rather than do a string concatenation, use a stringbuilder obj.
        Dim strBuilder As New System.Text.StringBuilder()
        ' Now we need to run each element of the byte array through
        ' ChrW() function (one char per byte, whatever the code page),
        ' and add the results into strBuilder
        For i = 0 To retVals.Length - 1
            strBuilder.Append(ChrW(retVals(i)))
        Next i
        ' return the ciphertext string.
        Erase retVals
        Return (strBuilder.ToString)
    End Function
    ' Other overloads for decryption are pretty similar, using the 
    ' instuctions above in reverse. These have been included for
    ' completeness.
    Public Function Decrypt(ByVal inputInBytes() As Byte) As Byte()
        Dim DES As New System.Security.Cryptography.TripleDESCryptoServiceProvider()
        Dim transform As ICryptoTransform = DES.CreateDecryptor(bytekey, byteIVector)
        Dim memStream As New MemoryStream
        Dim writeStream As New CryptoStream(memStream, transform, CryptoStreamMode.Write)
        writeStream.Write(inputInBytes, 0, inputInBytes.Length)
        writeStream.FlushFinalBlock()
        Dim decryptedString_bytes(memStream.Length - 1) As Byte
        memStream.Position = 0
        memStream.Read(decryptedString_bytes, 0, memStream.Length)
        writeStream.Close()
        Return decryptedString_bytes
    End Function
    Public Function Decrypt(ByVal argString As String) As String
        Dim arrString(argString.Length - 1) As Byte
        Dim arrChars() As Char
        Dim i As Integer
        Dim intArrLowerBound As Integer = 0
        arrChars = argString.ToCharArray()
        For i = intArrLowerBound To argString.Length - 1
            arrString(i) = CByte(AscW(arrChars(i)))
        Next i
        Erase arrChars
        Dim retVals() As Byte = Decrypt(arrString)
        Return System.Text.Encoding.UTF8.GetString(retVals)
    End Function
    ' Security Key (key and byteIVector) are typically stored outside
    '  of the code,and would probably be accessed via a method call 
    '  to keep them out of the limelight of the code, and to allow for
    '  randomization.
    ' Main Key Variable
    Private bytekey() As Byte
    ' Initialization Vector
    Private byteIVector() As Byte
    ' Default Constructor
    Public Sub New()
        ' The IV is the length of one 3DES block (8 bytes)
        ' Placeholder key; replace with the deployed 24-byte key
        bytekey = New Byte() {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, _
            12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24}
        byteIVector = New Byte() {218, 200, 69, 26, 68, 178, 110, 66}
    End Sub
End Class ' class Encryption
