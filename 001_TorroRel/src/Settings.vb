Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms
Public Class Settings
    Private _objDataset As DataSet              ' Dataset used for settings
    Private _bAllUsers As Boolean               ' Flag for whether settings are for a single user, or everbody
    'Non-Default Settings file parameters
    Private _sAlternatePath As String = String.Empty              ' Any alternate path specified for the file
    Private _sAlternateName As String = String.Empty              ' Any alternate name specified for the filename
    Private _sAlternateExt As String = String.Empty               ' Any alternate extension specified for the filename
    Private _sXMLFilename As String = String.Empty                ' Filename for the settings file
    Private _bEncryptFile As Boolean = False                      ' Whether to encrypt the settings file

    <Description("Get the raw dataset for the Settings file")> Public ReadOnly Property DataSet() As DataSet
        Get
            ' Return the entire dataset 
            Return _objDataset
        End Get
    End Property
    ' Non-Default settings file properties
    <Description("Get/Set Alternate Path for the Settings file")> _
        Public Property AlternatePath() As String
        ' Get/Set Alternate Path to use for the file
        Get
            Return _sAlternatePath
        End Get
        Set(ByVal Value As String)
            _sAlternatePath = Value
        End Set
    End Property
    <Description("Get/Set Alternate name for the Settings file")> _
    Public Property AlternateName() As String
        ' Get/Set Alternate file name to use for the file
        Get
            Return _sAlternateName
        End Get
        Set(ByVal Value As String)
            _sAlternateName = Value
        End Set
    End Property
    <Description("Get/Set Alternate filename extension for the Settings file")> _
        Public Property AlternateExtension() As String
        ' Get/Set Alternate file name extension to use for the file
        Get
            Return _sAlternateExt
        End Get
        Set(ByVal Value As String)
            _sAlternateExt = Value
        End Set
    End Property
    <Description("Get/Set Alternate path and filename for the Settings file")> _
        Public Property AlternateFullFilename() As String
        ' Get/Set Alternate file name to use for the file
        Get
            Return _sXMLFilename
        End Get
        Set(ByVal Value As String)
            _sXMLFilename = Value
        End Set
    End Property
    <Description("Get/Set whether Encryption is used for the Settings file")> _
        Public Property Encrypt() As Boolean
        ' Get/Set whether to encrypt the file
        Get
            Return _bEncryptFile
        End Get
        Set(ByVal Value As Boolean)
            _bEncryptFile = Value
        End Set
    End Property

    Public Function DeleteSetting(ByVal sSection As String, ByVal sKey As String) As Boolean
        Dim i As Integer
        Dim objRow As DataRow
        Dim objTable As DataTable
        Try
            ' If we haven't populated the filename, take a stab at one
            If _sXMLFilename.Length = 0 Then SetupFileName()
            If _objDataset Is Nothing Then
                ' Check if settings file exists. If so, populate the variables
                objTable = GetDataFromFile(sSection, _bEncryptFile)
                If (Not objTable Is Nothing) Then
                    ' We DID have a table with settings for this section
                Else
                    ' Otherwise.....
                    Return False
                End If
            Else
                ' Otherwise secure the table for this section
                objTable = _objDataset.Tables(sSection)
            End If
            ' If the table does not exist, there does not have to be an error            
            If IsNothing(objTable) = False Then
                For i = 0 To objTable.Rows.Count - 1
                    ' Set the datarow
                    objRow = objTable.Rows(i)
                    ' Check if this row has the key value we are after
                    If CType(objRow.Item("Key"), String).ToUpper = sKey.ToUpper Then
                        ' This is the row to delete, then write the file without it
                        objTable.Rows.RemoveAt(i)
                        If _bEncryptFile = True Then
                            Dim objMemoryStream As New MemoryStream
                            _objDataset.WriteXml(objMemoryStream)
                            File.WriteAllBytes(_sXMLFilename, New Encryption().Encrypt(objMemoryStream.ToArray))
                        Else
                            _objDataset.WriteXml(_sXMLFilename)
                        End If
                        ' exit the loop
                        Exit For
                    End If
                Next
            End If
            Return True
        Catch objException As Exception
            ' Throw the error
            Throw New Exception("Unable to Delete Settings value (" & sKey.Trim.ToUpper & ").  " & _
                "Returned error is " & objException.Message)
        End Try
    End Function

    Public Function GetSetting(ByVal sSection As String, ByVal sKey As String, ByVal nKeyDefaultValue As Decimal) As Decimal
        Dim objValue As Object
        Try
            objValue = GetSetting(sSection, sKey, CStr(nKeyDefaultValue))
            If objValue Is Nothing Then
                Return nKeyDefaultValue
            Else
                Return CType(objValue, Decimal)
            End If
        Catch objException As Exception
            Return nKeyDefaultValue
        End Try
    End Function
    Public Function GetSetting(ByVal sSection As String, ByVal sKey As String, ByVal bKeyDefaultValue As Boolean) As Boolean
        Dim objValue As Object
        Try
            objValue = GetSetting(sSection, sKey, CStr(bKeyDefaultValue))
            If objValue Is Nothing Then
                Return bKeyDefaultValue
            Else
                Return CType(objValue, Boolean)
            End If
        Catch objException As Exception
            Return bKeyDefaultValue
        End Try
    End Function
    Public Function GetSetting(ByVal sSettings As String, ByVal sKey As String, ByVal sKeyDefaultValue As String) As Object
        Dim i As Integer
        Dim objRow As DataRow
        Dim objTable As DataTable
        Try
            ' If we haven't populated the filename, take a stab at one
            If _sXMLFilename.Length = 0 Then SetupFileName()
            If _objDataset Is Nothing Then
                ' Check if settings file exists. If so, populate the variables
                objTable = GetDataFromFile(sSettings, _bEncryptFile)
                If (Not objTable Is Nothing) Then
                    ' Otherwise we DID have a table, any settings are in this section
                Else
                    ' Otherwise return the default value
                    Return sKeyDefaultValue
                End If
            Else
                ' Otherwise secure the table for this section
                objTable = _objDataset.Tables(sSettings)
            End If
            ' If the table does not exist, there does not have to be an error            
            If IsNothing(objTable) = False Then
                For i = 0 To objTable.Rows.Count - 1
                    ' Set the datarow
                    objRow = objTable.Rows(i)
                    ' Check if this row has the key value we are after
                    If CType(objRow.Item("Key"), String).ToUpper = sKey.ToUpper Then
                        ' This is the row we want, so read from it
                        Return objRow.Item("Value")
                    End If
                Next
            End If
            Return sKeyDefaultValue
        Catch objException As Exception
            ' Throw the error
            Throw New Exception("Unable to Get Settings value (" & sKey.Trim.ToUpper & ").  " & _
                "Returned error is " & objException.Message)
        End Try
    End Function
    Public Sub New(ByVal bAllUsers As Boolean)
        ' Store whether this applies for all users or just this one
        Try
            _bAllUsers = bAllUsers
            _sAlternatePath = String.Empty              ' Any alternate path specified for the file
            _sAlternateName = String.Empty              ' Any alternate name specified for the filename
            _sAlternateExt = String.Empty               ' Any alternate extension specified for the filename
            _sXMLFilename = String.Empty                ' Filename for the settings file
            _bEncryptFile = False                       ' Whether to encrypt the settings file
        Catch objException As Exception
            ' Throw the error
            Throw New Exception(objException.Message)
        End Try
    End Sub
    Public Sub SaveSetting(ByVal sSection As String, ByVal sKey As String, ByVal bValue As Boolean)
        Try
            SaveSetting(sSection, sKey, CStr(bValue))
        Catch objException As Exception
            ' Throw the error
            Throw New Exception(objException.Message)
        End Try
    End Sub
    Public Sub SaveSetting(ByVal sSection As String, ByVal sKey As String, ByVal nValue As Decimal)
        Try
            SaveSetting(sSection, sKey, CStr(nValue))
        Catch objException As Exception
            ' Throw the error
            Throw New Exception(objException.Message)
        End Try
    End Sub
    Public Sub SaveSetting(ByVal sSection As String, ByVal sKey As String, ByVal dValue As Date)
        Try
            SaveSetting(sSection, sKey, Format(dValue, "Short Date"))
        Catch objException As Exception
            ' Throw the error
            Throw New Exception(objException.Message)
        End Try
    End Sub
    Public Sub SaveSetting(ByVal sSection As String, ByVal sKey As String, ByVal sValue As String)
        Dim i As Integer
        Dim bFound As Boolean
        Dim objTable As DataTable
        Dim objMemoryStream As MemoryStream
        Dim dsFileStream As FileStream
        Dim objXMLEncryptor As Encryption
        Try
            ' If we haven't populated the filename, take a stab at one
            If _sXMLFilename.Trim.Length = 0 Then SetupFileName()
            ' Start from the settings already in the file, so that they are kept
            If _objDataset Is Nothing Then GetDataFromFile(sSection, _bEncryptFile)
            If _objDataset Is Nothing Then
                ' If we haven't instantiated a dataset yet
                ' Create the dataset
                _objDataset = New DataSet
                ' Create the table
                objTable = CreateDataTable(sSection, sKey, sValue)
                ' And add it to the datset
                _objDataset.Tables.Add(objTable)
            Else
                ' Otherwise get the section for the dataset
                objTable = _objDataset.Tables(sSection)
                If objTable Is Nothing Then
                    ' If there was no table yet for this section, create one
                    objTable = CreateDataTable(sSection, sKey, sValue)
                    ' And the create table to this dataset
                    _objDataset.Tables.Add(objTable)
                Else
                    ' We found the table, so search for the row
                    ' In which this is wanted
                    bFound = False
                    ' Cycle through all the rows
                    For i = 0 To objTable.Rows.Count - 1
                        ' Does this row have the key that matches ?
                        If CType(objTable.Rows(i).Item("key"), String).ToUpper = sKey.ToUpper Then
                            ' Update it if Yes
                            objTable.Rows(i).Item("value") = sValue
                            bFound = True
                            Exit For
                        End If
                    Next
                    ' If we didn't find it
                    If bFound = False Then
                        ' Then add another row
                        AddRow(objTable, sKey, sValue)
                    End If
                End If
            End If
            If _bEncryptFile = True Then
                ' Create a memory stream to store the serialized XML
                objMemoryStream = New MemoryStream
                ' Serialize the XML to this memory stream
                _objDataset.WriteXml(objMemoryStream)
                ' Encrypt it
                objXMLEncryptor = New Encryption
                Dim bytesEncrypted As Byte() = objXMLEncryptor.Encrypt(objMemoryStream.ToArray)
                ' Save the data to a filestream
                dsFileStream = New FileStream(_sXMLFilename, FileMode.Create)
                dsFileStream.Write(bytesEncrypted, 0, bytesEncrypted.Length)
                dsFileStream.Close()
            Else
                ' Otherwise just save the regular way
                _objDataset.WriteXml(_sXMLFilename)
            End If
            Exit Sub
        Catch objException As Exception
            ' Throw the error
            Throw New Exception("Unable to update Settings file, value (" & sKey.Trim.ToUpper & ").  " & _
                "Returned error is " & objException.Message)
        End Try
    End Sub
    Private Sub AddRow(ByRef objDataTable As DataTable, ByVal sKey As String, ByVal objValue As Object)
        Dim objRow As DataRow
        Try
            objRow = objDataTable.NewRow
            objRow(0) = sKey.ToUpper
            objRow(1) = objValue
            objDataTable.Rows.Add(objRow)
        Catch objException As Exception
            ' Throw the error
            Throw New Exception(objException.Message)
        End Try
    End Sub
    Private Function CreateDataTable(ByVal sSection As String, ByVal sKey As String, ByVal objValue As Object) As DataTable
        Try
            Dim objDataTable As New DataTable(sSection)
            objDataTable.Columns.Add("Key", System.Type.GetType("System.String"))
            objDataTable.Columns.Add("Value", System.Type.GetType("System.String"))
            AddRow(objDataTable, sKey, objValue)
            Return (objDataTable)
        Catch objException As Exception
            ' Throw the error
            Throw New Exception(objException.Message)
        End Try
    End Function
    Private Function GetDataFromFile(ByVal sTableName As String, ByVal bEncryptedFile As Boolean) As DataTable
        Try
            Dim objTable As DataTable
            If File.Exists(_sXMLFilename) = False Then Return Nothing
            _objDataset = New DataSet
            If bEncryptedFile = True Then
                Dim objXMLFileInfo As New FileInfo(_sXMLFilename)
                Dim objFileReader As FileStream = objXMLFileInfo.OpenRead
                Dim i As Integer = CInt(objFileReader.Length)
                Dim bytesReadFromFile(i - 1) As Byte
                objFileReader.Read(bytesReadFromFile, 0, i)
                objFileReader.Close()
                Dim objXMLDecryptor As New Encryption
                Dim bytedecrypted As Byte() = objXMLDecryptor.Decrypt(bytesReadFromFile)
                Dim xmlMemoryStream As New MemoryStream(bytedecrypted)
                _objDataset.ReadXml(xmlMemoryStream)
            Else
                _objDataset.ReadXml(_sXMLFilename)
            End If
            ' Return the applicable table to whatever called us
            objTable = _objDataset.Tables(sTableName)
            Return (objTable)
        Catch objException As Exception
            ' Throw the error
            Throw New Exception(objException.Message)
        End Try
    End Function
    Private Sub SetupFileName()
        Dim sExt As String
        Dim sName As String
        Dim sPath As String
        Try
            ' If no path was specified, use the application's folder
            If _sAlternatePath.Trim = "" Then
                sPath = Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly.Location)
            Else
                ' Otherwise just use the path specified
                sPath = _sAlternatePath.TrimEnd("\"c, "/"c)
            End If
            If _sAlternateName.Trim = "" Then
                ' If someone did not specify an alternate
                ' then default to the application's assembly name
                sName = System.Reflection.Assembly.GetEntryAssembly.GetName.Name
            Else
                ' Otherwise just use the specified one
                sName = _sAlternateName
            End If
            ' If someone did not specify an alternate extension
            ' then default to xml
            If _sAlternateExt.Trim = "" Then
                sExt = "xml"
            Else
                ' Otherwise just use the specified one
                sExt = _sAlternateExt
            End If
            If _bAllUsers = True Then
                ' Set the filename, lower case
                _sXMLFilename = sPath & "\" & sName.ToLower & "." & sExt
            Else
                ' Set the filename, lower case
                _sXMLFilename = sPath & "\" & sName.ToLower & "_" & Environ("UserName").ToLower & "." & sExt
            End If
        Catch objException As Exception
            ' Throw the error
            Throw New Exception(objException.Message)
        End Try
    End Sub

End Class
