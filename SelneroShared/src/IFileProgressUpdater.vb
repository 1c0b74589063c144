''' <summary>
''' Contract for exam and support-file transfers. The synchronous members return downloaded data
''' as byte arrays. RetrieveExamAndSupportFiles_Async returns nothing, so callers must handle
''' WSWorkerComplete, WSWorkerCancelled and WSWorkerError to learn the outcome. Note that
''' submitTest takes a plain password while the other members take a hash.
''' </summary>
Public Interface IFileProgressUpdater
    'synchronous version of retrieve exam
    Function RetrieveExam(ByVal userName As String, ByVal passHash As Byte(), ByVal keyToEncryptWith As Byte(), ByVal SKU As String,
                          ByVal EID As String, ByVal asDemo As Boolean) As Byte()

    'synchronous version of retrieve support files
    Function RetrieveSupportFiles(ByVal userName As String, ByVal passHash As Byte(), ByVal updateManifest As FileUpdater.FileManifest, ByVal SKU As String) As Byte()

    'downloads the patch and returns it as bytes
    Function UpdateExam(ByVal userName As String, ByVal passHash As Byte(), ByVal keyToEncryptWith As Byte(), ByVal SKU As String,
                        ByVal lastUpdate As String, ByVal asDemo As Boolean) As Byte()

    'submits a test to the server
    Function submitTest(ByVal userName As String, ByVal password As String, ByVal testToSend As Byte(), ByVal sku As String) As Integer

    'asynchronous method to retrieve exam and support files
    Sub RetrieveExamAndSupportFiles_Async(ByVal userName As String, ByVal passHash() As Byte, ByVal keyToEncryptWith() As Byte, ByVal SKU As String,
                                          ByVal EID As String, ByVal asDemo As Boolean, ByVal supportFileDir As String)

    'Use for when the background worker is complete
    'wsResults: results of completion
    Event WSWorkerComplete(ByVal wsResults As List(Of WsBytesResult))

    'Use for when a timeout occurs
    'msg: the reason for the timeout
    Event WSWorkerCancelled(ByVal msg As String)

    'Use for when an error occurs when spawning a thread to do work
    'e: the exception that triggered the error
    Event WSWorkerError(ByVal msg As String, ByVal e As Exception)

End Interface
