Imports System.IO

''' <summary>
''' General utilities that don't fit elsewhere
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class Util

    ''' <summary>
    ''' Private constructor as we have no need to create instances of our util class
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub New()
        'nothing to construct here...this is a shared methods only class
    End Sub

    ''' <summary>
    ''' Create a directory with a guaranteed usable name
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function CreateUsableTempDir() As DirectoryInfo
        ' The trailing separator is needed because PackageLogsForSupport appends the zip file
        ' name straight onto FullName.
        Dim pathRoot As String
        Dim startRand As String = Path.GetRandomFileName()
        pathRoot = Path.GetTempPath() + startRand + Path.DirectorySeparatorChar

        ' If a folder with this random name already exists, it is reused as is, with its
        ' contents kept.
        If Not Directory.Exists(pathRoot) Then
            Return Directory.CreateDirectory(pathRoot)
        Else
            Return New DirectoryInfo(pathRoot)
        End If

    End Function

    ''' <summary>
    ''' Open the passed in file path in windows explorer
    ''' </summary>
    ''' <param name="fileToHighlight"></param>
    ''' <returns>true if path exists on disk and is successfully passed to explorer for selection; false otherwise</returns>
    ''' <remarks></remarks>
    Public Shared Function OpenPathInExplorer(ByVal fileToHighlight As String) As Boolean
        ' File.Exists is False for a directory, so a folder path returns False and Explorer is
        ' not started.
        If File.Exists(fileToHighlight) Then
            ' "/select," opens the parent folder with the file highlighted. True only means
            ' Explorer was started, since Process.Start does not wait for it.
            Process.Start("explorer.exe", "/select," & fileToHighlight)
            Return True
        End If

        ' Debug.Print only runs in debug builds, so release builds return False silently.
        Debug.Print("Requested file does not exist on disk!")
        Return False

    End Function

    ''' <summary>
    ''' Creates a zip of our logs (and support dir and databases, shown to user for BE features) to send to support
    ''' DOES NOT STRIP CURRENT USER FROM LOG FILE NAMES
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function PackageLogsForSupport(ByVal pathsToZip As IEnumerable(Of PathForZip)) As String
        ' Each call gets a new random folder, so earlier zips are not overwritten. This method
        ' never deletes the folder or the zip.
        Dim tempDirInfo As DirectoryInfo = CreateUsableTempDir()
        Dim zipFileName As String = "SelneroLogs.zip"
        ' For example, the temp path plus "<random>\" plus the zip name gives
        ' "...\Temp\<random>\SelneroLogs.zip".
        Dim dirToZipInto As String = tempDirInfo.FullName & zipFileName

        'create a filestream and send it to the zip for outputstream....then zip it
        Using outputBaseStream As New FileStream(dirToZipInto, FileMode.Create, FileAccess.ReadWrite, FileShare.None)
            ' The inner Using is disposed first, so the zip is finished before the file stream
            ' closes. Keep this nesting order.
            Using outputZipStream As New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(outputBaseStream)
                outputZipStream.SetLevel(6)   'level 6 is 'good' compression, best tradeoff point (9 is max which basically no one uses)

                ' Entries whose FullPath is not an existing directory are skipped. With none
                ' left, an empty zip is still created and returned.
                For Each p As PathForZip In pathsToZip
                    If Directory.Exists(p.FullPath) Then
                        Dim strippedRoot As String = p.RootPathToStripFromZip
                        ' The count takes the root plus one separator, whether or not the root
                        ' ends in one. "C:\Logs" and "C:\Logs\" both give 8.
                        ' RootPathToStripFromZip must not be Nothing here.
                        Dim stripCharCount As Integer = strippedRoot.Length + If(strippedRoot.EndsWith(Path.DirectorySeparatorChar),
                                                                                    0,
                                                                                    1)
                        'don't pass in the dir to zip as a new root because we don't want the folder itself in the zip, just its contents
                        'which are all assumed to be files here as described here: http://en.wikipedia.org/wiki/Log_file
                        '-it says do not make sub directories for logs
                        Compression.CompressFolderToZipStream(p.FullPath, outputZipStream, stripCharCount)
                    End If
                Next
            End Using
        End Using

        Return dirToZipInto
    End Function

    ''' <summary>
    ''' clone a serializable object via in memory mechanism
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="toClone"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Reflection.Obfuscation(Exclude:=True)>
    Public Shared Function Clone(Of T)(ByVal toClone As T) As T
        Dim objToReturn As T = Nothing
        Dim inMemStream As New MemoryStream
        Try
            ' BinaryFormatter needs every type in the object graph marked Serializable,
            ' otherwise Serialize throws.
            Dim outMemBinFormatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            With outMemBinFormatter
                ' The Clone context lets types with custom serialization hooks tell a copy
                ' from a persistent save.
                .Context = New Runtime.Serialization.StreamingContext(Runtime.Serialization.StreamingContextStates.Clone)
            End With

            outMemBinFormatter.Serialize(inMemStream, toClone)
            ' Rewind first, or Deserialize would start reading at the end of the stream.
            inMemStream.Seek(0, SeekOrigin.Begin)

            ' Deserialize returns Object. This assignment to T only compiles because this file
            ' does not use Option Strict On.
            objToReturn = outMemBinFormatter.Deserialize(inMemStream)
        Catch ex As Exception
            Throw ex
        Finally
            ' The stream is closed whether or not serialization threw.
            inMemStream.Close()
            inMemStream = Nothing
        End Try

        Return objToReturn
    End Function

    ''' <summary>
    ''' take an object of type T and create an xml file out of it on disk
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="toSerialize"></param>
    ''' <param name="path">Path to save this item to</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function XmlSerializeToDisk(Of T)(ByVal toSerialize As T, ByVal path As String) As Boolean
        ' File.Create creates or empties the file before serializing. If toSerialize is
        ' Nothing, GetType throws after that has already happened.
        Dim outFile As FileStream = File.Create(path)
        Try
            ' The serializer is built from the runtime type, not T. Reading the file back with
            ' GetType(T) then needs an XmlInclude for any derived type, as WhatsNewItem has.
            Dim outXmlFormatter As Xml.Serialization.XmlSerializer = New Xml.Serialization.XmlSerializer(toSerialize.GetType)

            outXmlFormatter.Serialize(outFile, toSerialize)
        Finally
            If outFile IsNot Nothing Then
                outFile.Dispose()
            End If
        End Try

        ' Serializer failures propagate as exceptions rather than a False return.
        If File.Exists(path) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' take an xml file and recreate the object given the known data type
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="path">file to deserialize from</param>
    ''' <returns></returns>
    ''' <remarks>if file does not exist, returns default value of type given by T</remarks>
    Public Shared Function XmlDeSerializeFromDisk(Of T)(ByVal path As String) As T
        Dim objToReturn As T = Nothing

        'does file exist?
        If File.Exists(path) Then
            'hook up the file to a stream
            Dim inFileStream As FileStream = File.Open(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            ' FileShare.ReadWrite above lets the read go ahead while another handle has the
            ' file open for writing.
            Try
                Dim inXmlFormatter As New Xml.Serialization.XmlSerializer(GetType(T))
                ' DTDs are ignored and no resolver is set, so the file's external references
                ' are never fetched.
                Dim readerSettings As New Xml.XmlReaderSettings With {.DtdProcessing = Xml.DtdProcessing.Ignore, .XmlResolver = Nothing}
                Using inXmlReader As Xml.XmlReader = Xml.XmlReader.Create(inFileStream, readerSettings)
                    ' Malformed XML or a mismatched root element throws
                    ' InvalidOperationException instead of returning the default.
                    objToReturn = inXmlFormatter.Deserialize(inXmlReader)
                End Using
            Finally
                If inFileStream IsNot Nothing Then
                    inFileStream.Dispose()
                End If
            End Try
        End If

        Return objToReturn
    End Function

    ''' <summary>
    ''' serialize a memory stream into an xml file that is returned
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="toSerialize"></param>
    ''' <returns></returns>
    ''' <remarks>returns the MemoryStream when completed, which caller MUST dispose of asap once finished with it</remarks>
    Public Shared Function XmlSerializeToMem(Of T)(ByVal toSerialize As T) As MemoryStream
        ' The runtime type is used here as well, so toSerialize must not be Nothing.
        Dim xmlFormatter As New Xml.Serialization.XmlSerializer(toSerialize.GetType)
        Dim returnedMemStream As New MemoryStream
        xmlFormatter.Serialize(returnedMemStream, toSerialize)
        ' The stream is rewound so it can go straight to XmlDeserializeFromMem.
        returnedMemStream.Seek(0, SeekOrigin.Begin)

        Return returnedMemStream
    End Function

    ''' <summary>
    ''' Takes a memorystream serialized by the XmlSerializeToMem function and converts back to type T
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="memStream">assumes memory stream is _already_ seeked to the right place and that this memory stream ONLY contains the serialized object</param>
    ''' <returns></returns>
    ''' <remarks>caller must dispose of memory stream once finished with it</remarks>
    Public Shared Function XmlDeserializeFromMem(Of T)(ByVal memStream As MemoryStream) As T
        Dim objToReturn As T = Nothing

        Dim xmlFormatter As New Xml.Serialization.XmlSerializer(GetType(T))
        Dim readerSettings As New Xml.XmlReaderSettings With {.DtdProcessing = Xml.DtdProcessing.Ignore, .XmlResolver = Nothing}
        ' CloseInput defaults to False, so disposing the reader leaves memStream open for the
        ' caller.
        Using memXmlReader As Xml.XmlReader = Xml.XmlReader.Create(memStream, readerSettings)
            objToReturn = xmlFormatter.Deserialize(memXmlReader)
        End Using

        Return objToReturn
    End Function

    ''' <summary>
    ''' Takes a byte array and converts it to type T using xmlserialization 
    ''' functions. MUST be an xml array for this to give correct results
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="arrayToConvert"></param>
    ''' <returns>new type T if successfully converted, default value of T otherwise</returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertFromByteArray(Of T)(ByVal arrayToConvert As Byte()) As T
        ' Nothing or an empty array returns the default of T without parsing anything.
        If arrayToConvert Is Nothing OrElse arrayToConvert.Length <= 0 Then
            Return Nothing
        End If

        Dim memStream As New MemoryStream
        Try
            memStream.Write(arrayToConvert, 0, arrayToConvert.Length)
            ' Write leaves Position at the end, so rewind before reading.
            memStream.Seek(0, SeekOrigin.Begin)
            ' The Finally runs after deserialization finishes, so the stream is disposed only
            ' once it has been read.
            Return XmlDeserializeFromMem(Of T)(memStream)
        Finally
            If memStream IsNot Nothing Then
                memStream.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Takes an object and converts it into a byte array suitable for using
    ''' by the xmldeserialize functions
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="objectToConvert"></param>
    ''' <returns>byte array of converted object data ready for use with xmldeserialize functions</returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertToByteArray(Of T)(ByVal objectToConvert As T) As Byte()
        ' Nothing returns Nothing, so GetType in XmlSerializeToMem is never reached with a
        ' null.
        If objectToConvert Is Nothing Then
            Return Nothing
        End If

        Dim memStream As MemoryStream = XmlSerializeToMem(objectToConvert)
        Try
            ' ToArray copies the whole buffer regardless of Position. ConvertFromByteArray
            ' with the same T reads it back.
            Return memStream.ToArray
        Finally
            If memStream IsNot Nothing Then
                memStream.Dispose()
            End If
        End Try
    End Function
End Class
