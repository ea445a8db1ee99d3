Namespace NMSDVDNet.VBSamples.DynamicDataWriter
Public Module modGlobals

    ''' <summary>
    ''' Divides by 1048576 (1024 * 1024), so MB here is a binary megabyte. For example, 1572864
    ''' bytes gives "1.50 MB" and 0 gives "0.00 MB". The decimal separator follows the current
    ''' culture.
    ''' </summary>
    Public Function ConvertBytesToMBString(ByVal ulngBytes As ULong) As String
        'Value to Convert
        'Decimal: ulngBytes
        'Byte: 1
        'Kilobyte: 1024
        'Megabyte: 1024 #1048576#
        'Gigabyte: 1024 #1073741824#
        'Terabyte: 1024 #1099511627776#
        ConvertBytesToMBString = String.Format("{0:0.00} MB", ulngBytes / 1048576.0)
    End Function

    ''' <summary>
    ''' This function creates a formated message string from the objError wrapped IWriteError object.
    '''  
    ''' </summary>
    ''' <param name="objError">The object to graph error information from</param>
    ''' <param name="lImageID">The image file ID that is a source or destination location. This ID is needed to get the file name of the location</param>
    ''' <returns>A formatted error message string of the error information</returns>
    ''' <remarks></remarks>
    Public Function GetWriteErrorMsg(ByRef objError As SelviTor.NMSDVDNet.IWriteError, ByRef lImageID As Integer) As String

        Dim objFileError As SelviTor.NMSDVDNet.IFileError
        Dim objDevError As SelviTor.NMSDVDNet.IDeviceError
        Dim sMsg As String

        'The error object is not nothing so check see if the error type
        Select Case objError.getWriteErrorCode

            ' objError must not be Nothing, because its code is read before any check. Each known
            ' code reads its own detail object and puts the numeric code in parentheses.
            Case SelviTor.NMSDVDNet.IWriteError.eWriteErrorCode.kDeviceError
                objDevError = objError.getDeviceError
                sMsg = "Device Error: (" & CInt(objDevError.getDeviceErrorCode) & ")   " & objDevError.getErrorContextMsg & vbCrLf & objDevError.getSenseErrorMsg & " - " & objDevError.getSenseString

            Case SelviTor.NMSDVDNet.IWriteError.eWriteErrorCode.kOutputFileError
                objFileError = objError.getFileError
                ' The file name goes on a second line, in single quotes.
                sMsg = "Output File Error: (" & CInt(objFileError.getFileErrorCode) & ")   " & objFileError.getErrorMsg & vbCrLf & "'" & objFileError.getFileName & "'"

            Case SelviTor.NMSDVDNet.IWriteError.eWriteErrorCode.kSourceFileError
                objFileError = objError.getFileError
                sMsg = "Source File Error: (" & CInt(objFileError.getFileErrorCode) & ")   " & objFileError.getErrorMsg & vbCrLf & "'" & objFileError.getFileName & "'"

            Case SelviTor.NMSDVDNet.IWriteError.eWriteErrorCode.kSystemError

                sMsg = "System Error: (" & objError.getSystemErrorCode & ")   " & objError.getErrorMsg

            ' Codes not listed above still get a message with the raw write error code and text.
            Case Else
                sMsg = "Write Error: (" & CInt(objError.getWriteErrorCode) & ")   " & objError.getErrorMsg
        End Select

        Return sMsg

    End Function

End Module
End Namespace
