' Uploads a data file in fixed-size blocks through transport steps that a subclass supplies:
' GetInstData, Open, one SendBlock per full block, then Close, stopping as soon as any step
' reports failure. Subclasses see the file only through the shared buffer field. It holds the
' current block when SendBlock runs and the trimmed final remainder when Close runs. Progress is
' 10 after each setup step, 70 spread over the blocks, then 100.
Imports System.IO
Imports System.ComponentModel

Public MustInherit Class classWebServiceExport

    Protected datFilePath As String
    Protected rid As String
    Protected agency As String
    Protected year As String
    Protected name As String
    Protected taxID As String
    Protected blockSize As Integer = 1500000
    Protected buffer() As Byte
    Protected filename As String = ""
    Protected updatePercent As Integer = 0

    Protected MustOverride Function Open() As ExportResult

    Protected MustOverride Function SendBlock() As ExportResult

    Protected MustOverride Function Close() As ExportResult

    Protected MustOverride Function Cancel() As ExportResult

    Protected MustOverride Function GetInstData() As ExportResult

    ''' <summary>
    ''' A step that reports failure has its result returned at once. A step that throws is logged
    ''' with the step's name and the exception is rethrown.
    ''' </summary>
    Public Shared Function Export(ByVal ws As classWebServiceExport, ByVal DatFilePath As String, ByVal bw As BackgroundWorker) As ExportResult
        ws.datFilePath = DatFilePath
        Dim result As ExportResult
        Dim progress As Double = 0

        ' Throws before any step runs unless the assembly's company name matches a fixed value.
        If My.Application.Info.CompanyName <> "SynoNix" Then
            Throw New Exception("Unauthorized use of Web Service.")
        End If

        Try

            result = ws.GetInstData()

            If Not result.success Then Return result

            progress += 10
            bw.ReportProgress(CInt(progress))

        Catch ex As Exception

            Call classSubmission.LogError("classWebServiceExport.GetInstData failed: " & ex.Message)

            Throw

        End Try

        Try

            result = ws.Open()

            If Not result.success Then Return result

            progress += 10
            bw.ReportProgress(CInt(progress))

        Catch ex As Exception

            Call classSubmission.LogError("classWebServiceExport.Open failed: " & ex.Message)

            Throw

        End Try

        Dim fs As FileStream = Nothing

        Try

            fs = New FileStream(DatFilePath, FileMode.Open, FileAccess.Read)

            Dim bytesRead As Int32
            ReDim ws.buffer(ws.blockSize - 1)

            Dim progPer As Double
            ' For a 4,000,000-byte file the ratio is about 2.67, so each of the two full blocks
            ' adds 26.25 points, reaching 72.5.
            progPer = 70 / (fs.Length / ws.blockSize)
            Do
                bytesRead = fs.Read(ws.buffer, 0, ws.blockSize)
                ' Only full reads are sent, and a short read ends the loop. Cancellation is
                ' checked after each sent block and returns Cancel's result without calling Close.
                If bytesRead = ws.blockSize Then
                    Try
                        result = ws.SendBlock()

                        If Not result.success Then Return result

                        progress += progPer
                        bw.ReportProgress(CInt(progress))

                    Catch ex As Exception

                        Call classSubmission.LogError("classWebServiceExport.SendBlock failed: " & ex.Message)

                        Throw

                    End Try

                    If bw.CancellationPending Then
                        result = ws.Cancel()
                        Return result
                    End If
                End If
            Loop While bytesRead = ws.blockSize

            ' Keeps only the bytes of the last short read, which is 1,000,000 bytes in that
            ' example. A file that is an exact multiple of the block size leaves the buffer empty.
            ReDim Preserve ws.buffer(CInt(fs.Length Mod (ws.blockSize) - 1))

        Catch ex As Exception

            Throw

        Finally
            If fs IsNot Nothing Then fs.Close()
        End Try

        Try
            result = ws.Close()

            If Not result.success Then Return result

            progress = 100
            bw.ReportProgress(CInt(progress))

        Catch ex As Exception

            Call classSubmission.LogError("classWebServiceExport.Close failed: " & ex.Message)

            Throw

        End Try


        Return result
    End Function


    Public Structure ExportResult
        Dim success As Boolean
        Dim message As String
        Dim code As String
    End Structure

End Class
