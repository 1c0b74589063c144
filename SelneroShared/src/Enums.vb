''' <summary>
''' Groups the program's status and error codes as nested enums. The same name can carry different
''' numbers in different enums, so a raw value means something only with its enum type:
''' UNSPECIFIED_ERROR is 6 in DownloadStatusCodes but 7 in FileAccessErrorCodes.
''' </summary>
Public Class Enums

    Public Enum DownloadStatusCodes
        Unknown = 0
        ''' <summary>
        ''' Success is 100, while the failures use small numbers, so a new failure code must not
        ''' take 100.
        ''' </summary>
        Success = 100
        INVALID_USERNAME_PASSWORD = 1
        NO_LICENSE_FOR_PRODUCT = 2
        MACHINE_NOT_AUTHORIZED_FOR_PRODUCT = 3
        UNSPECIFIED_ERROR = 6
        INVALID_COMPRESSION = 7
        NO_FILES_REQUIRED = 8
    End Enum

    ''' <summary>
    ''' Numbered 0 to 4 from smallest to largest, so comparing the values orders the sizes.
    ''' </summary>
    Public Enum InternetExplorerFontSizes
        Smallest = 0
        Smaller = 1
        Medium = 2
        Larger = 3
        Largest = 4
    End Enum

    Public Enum FileAccessErrorCodes
        INVALID_USERNAME_PASSWORD = 1
        NO_LICENSE_FOR_PRODUCT = 2
        MACHINE_NOT_AUTHORIZED_FOR_PRODUCT = 3
        PROGRAM_UPDATE_NEEDED = 4
        FILE_NOT_FOUND = 5
        NO_UPDATE_NEEDED = 6
        UNSPECIFIED_ERROR = 7
        EXAM_CONTENT_EMPTY = 8
    End Enum

    ''' <summary>
    ''' Int16 is the underlying type here, so these values convert to and from Short.
    ''' </summary>
    Public Enum UserAuthorizationResults As Int16
        SUCCESS = 1
        INVALID_USER_NAME_PASSWORD = 2
        USER_NOT_FOUND = 3
        INACTIVE_ACTIVATION_KEY = 4
        ACTIVATION_KEY_NOT_FOUND = 5
        UNSPECIFIED_ERROR = 6
    End Enum

    Public Enum NetsimReportingResults As Int16
        Success = 1
        InvalidUserNameOrPassword = 2
        InvalidCorporateCode = 3
        ReceivedBadData = 4
        SqlException = 5
        Shutdown = 6
    End Enum

    ''' <summary>
    ''' Submitter error codes from the ods web service.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum SubmitterErrors
        SUCCESS = 1
        INVALID_USER_NAME_PASSWORD = 2
        BAD_TEST_FILE = 3
        INSERT_FAILED = 4
        DECOMPRESSION_ERROR = 5
    End Enum

End Class
