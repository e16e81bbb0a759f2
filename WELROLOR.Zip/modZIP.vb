''' <summary>
''' Defines Long error codes for zip work: an existing or missing file, nothing to compress or
''' decompress, no compressed file or directory, a user abort, and an unknown or non-browsable item;
''' the last two codes use a different middle digit group.
''' </summary>
Module modZip

#Region "Error Codes"

    Public Const ZIP_ERR_FILE_EXIST As Long = 101400000001
    Public Const ZIP_ERR_FILE_DONT_EXIST As Long = 101400000002
    Public Const ZIP_ERR_NO_FILES_TO_COMPRESS As Long = 101400000003
    Public Const ZIP_ERR_NO_COMPRESSED_FILE As Long = 101400000004
    Public Const ZIP_ERR_NO_DIRECTORY As Long = 101400000005
    Public Const ZIP_USER_ABORT As Long = 101400000006
    Public Const ZIP_ERR_NO_FILES_TO_DECOMPRESS As Long = 101400000007
    Public Const ZIP_ERR_ITEM_UNKNOWN As Long = 101410000008
    Public Const ZIP_ERR_FILE_NOT_BROWSABLE As Long = 101410000009

#End Region

End Module
