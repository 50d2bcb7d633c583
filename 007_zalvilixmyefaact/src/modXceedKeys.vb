Module modXceedKeys

    ''' <summary>Xceed ZIP Compression for .Net 6.0</summary>
    Public Const XCEED_ZIP_COMPRESSION_6 As String = "<XCEED_ZIP_COMPRESSION_6_KEY>"
    ''' <summary>Xceed Winsock for .Net 1.2</summary>
    Public Const XCEED_WINSOCK_1_2 As String = "<XCEED_WINSOCK_1_2_KEY>"
    ''' <summary>Xceed Zip for .Net 2.3</summary>
    Public Const XCEED_ZIP_NET_2_3 As String = "<XCEED_ZIP_NET_2_3_KEY>"
    Public Const XCEED_STREAMING_COMPRESSION_NET_1 As String = "<XCEED_STREAMING_COMPRESSION_NET_1_KEY>"
    Public Const XCEED_ZIP_COMPACT_FRAMEWORK_NET_2_3 As String = "<XCEED_ZIP_COMPACT_FRAMEWORK_NET_2_3_KEY>"
    ''' <summary>Xceed FTP for .Net 2.1</summary>
    Public Const XCEED_FTP_NET_2_1 As String = "<XCEED_FTP_NET_2_1_KEY>"
    ''' <summary>Xceed Zip 64bit for .Net 6.1</summary>
    Public Const XCEED_ZIP_X64_6_1 As String = "<XCEED_ZIP_X64_6_1_KEY>"
    Public Const XCEED_ZIP_COMPRESION_LIBRARY_6_1 As String = "<XCEED_ZIP_COMPRESION_LIBRARY_6_1_KEY>"

    ''' <summary>Xceed FTP for .Net Compact Framework 3.6</summary>
    Public Const XCEED_FTP_NET_CF_3_6 As String = "<XCEED_FTP_NET_CF_3_6_KEY>"
    ''' <summary>Xceed FTP for .Net 3.6</summary>
    Public Const XCEED_FTP_NET_3_6 As String = "<XCEED_FTP_NET_3_6_KEY>"
    ''' <summary>Xceed Zip Compact Framework for .Net 3.6 Registration Key</summary>
    Public Const XCEED_ZIP_NET_CF_3_6 As String = "<XCEED_ZIP_NET_CF_3_6_KEY>"
    Public Const XCEED_ZIP_NET_SELFEXTRACTOR_3_6 As String = "<XCEED_ZIP_NET_SELFEXTRACTOR_3_6_KEY>"
    ''' <summary>Xceed Real-Time Zip for .Net 1.0</summary>
    Public Const XCEED_REALTIMEZIP_NET_1_0 As String = "<XCEED_REALTIMEZIP_NET_1_0_KEY>"
    ''' <summary>Xceed Real-Time Zip for .Net Compact Framework</summary>
    Public Const XCEED_REALTIMEZIP_NET_CF As String = "<XCEED_REALTIMEZIP_NET_CF_KEY>"
    ''' <summary>Xceed Backup Library 1.1</summary>
    Public Const XCEED_BACKUP_LIBRARY_1_1 As String = "<XCEED_BACKUP_LIBRARY_1_1_KEY>"
    ''' <summary>Xceed Binary Encoding Library 1.1</summary>
    Public Const XCEED_BINARY_ENCODING_LIBRARY_1_1 As String = "<XCEED_BINARY_ENCODING_LIBRARY_1_1_KEY>"
    ''' <summary>Xceed Encryption Library 1.1</summary>
    Public Const XCEED_ENCRYPTION_LIBRARY_1_1 As String = "<XCEED_ENCRYPTION_LIBRARY_1_1_KEY>"
    ''' <summary>Xceed FTP Library 1.1</summary>
    Public Const XCEED_FTP_LIBRARY_1_1 As String = "<XCEED_FTP_LIBRARY_1_1_KEY>"
    ''' <summary>Xceed Streaming Compression Library 1.1</summary>
    Public Const XCEED_STREAMING_COMPRESSION_LIBRARY_1_1 As String = "<XCEED_STREAMING_COMPRESSION_LIBRARY_1_1_KEY>"
    ''' <summary>Xceed Activities for Windows Foundation 1.1</summary>
    Public Const XCEED_ACTIVITIES_WF_1_1 As String = "<XCEED_ACTIVITIES_WF_1_1_KEY>"
    ''' <summary>Xceed Zip for .Net 3.5</summary>
    Public Const XCEED_ZIP_NET_3_5 As String = "<XCEED_ZIP_NET_3_5_KEY>"
    ''' <summary>Xceed FTP for .Net 3.5</summary>
    Public Const XCEED_FTP_NET_3_5 As String = "<XCEED_FTP_NET_3_5_KEY>"

End Module
