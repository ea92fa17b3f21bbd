Imports System.IO

Public Class SecurityTests
    <Fact>
    Public Sub EncryptionRoundTripsStringsAndBytes()
        Dim crypto As New Encryption
        ' 0 and 255 are included so the round trip covers the full byte range.
        Dim bytes As Byte() = {0, 1, 2, 200, 255, 42}

        Assert.Equal(bytes, crypto.Decrypt(crypto.Encrypt(bytes)))
        ' Encrypting must change the text rather than pass it through unchanged.
        Assert.NotEqual("order 1234", crypto.Encrypt("order 1234"))
        Assert.Equal("order 1234", crypto.Decrypt(crypto.Encrypt("order 1234")))
        ' Characters outside ASCII must come back intact through the string overloads.
        Assert.Equal("Straße 5 € 注文", crypto.Decrypt(crypto.Encrypt("Straße 5 € 注文")))
    End Sub

    <Fact>
    Public Sub RijndaelQueryStringDecryptsToItsVariables()
        Dim rijndael As New RijndaelString
        ' Encryption adds a time variable, which DaysOld reads as 0 for a query made now;
        ' ordercode comes back as the integer 4711.
        Dim query As String = rijndael.EncryptVariablesForQuerystring("ordercode=4711")

        Dim variables = rijndael.DecryptToStringDictionary(query)

        Assert.Equal("4711", variables("ordercode"))
        Assert.True(variables.ContainsKey("time"))
        Assert.Equal(4711, rijndael.VariableFromEncryptedString(query, "ordercode"))
        Assert.Equal(0, rijndael.DaysOld(query))
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub SettingsSaveReadBackAndDelete(ByVal encrypted As Boolean)
        Dim file As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        ' Each call opens a new Settings over the same file, so every check reads what an earlier
        ' instance saved; both plain and encrypted files are tried.
        Dim open = Function() New Settings(True) With {.AlternateFullFilename = file, .Encrypt = encrypted}
        open().SaveSetting("Scanner", "Port", "COM3")
        open().SaveSetting("Scanner", "Battery", True)

        Dim reader As Settings = open()
        Assert.Equal("COM3", reader.GetSetting("Scanner", "Port", "none"))
        Assert.True(reader.GetSetting("Scanner", "Battery", False))

        ' True means the key existed; the later save through this same instance does not bring the
        ' deleted key back.
        Assert.True(reader.DeleteSetting("Scanner", "Port"))
        Assert.Equal("none", open().GetSetting("Scanner", "Port", "none"))
        reader.SaveSetting("Scanner", "Battery", False)
        Dim after As Settings = open()
        Assert.Equal("none", after.GetSetting("Scanner", "Port", "none"))
        Assert.False(after.GetSetting("Scanner", "Battery", True))
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub SettingsFileLiesInTheAlternateFolder()
        ' The file name joins AlternatePath with the lower-cased AlternateName plus .xml.
        Dim settings As New Settings(True) With {.AlternatePath = "C:\Scan", .AlternateName = "Orders"}

        settings.GetSetting("Scanner", "Port", "none")

        Assert.Equal("C:\Scan\orders.xml", settings.AlternateFullFilename)
    End Sub
End Class
