''' <summary>
''' Files one page image of a document into a dated folder tree, records where it went, and hands
''' that record back as a ConversionStorage.Domain.Image. setAndMoveImage stores the document ID,
''' file name, page number and relative path before it touches the disk. Validate then copies those
''' fields, plus the separately set ID, into the new Image. Whether the file is copied, copied
''' without overwriting or moved depends on which radio button is checked on frmMain.
''' </summary>
Public Class ImageTextValidator
    Dim iDocID As Integer
    Dim sFileName As String
    Dim iID As Integer
    Dim iPageNumber As Integer
    Dim sRelativePath As String

    Public Sub setDocID(ByVal DocID As Integer)
        iDocID = DocID
    End Sub

    Public Sub setFileName(ByVal FileName As String)
        sFileName = FileName
    End Sub

    Public Sub setID(ByVal ID As Integer)
        iID = ID
    End Sub

    Public Sub setPageNumber(ByVal PageNumber As Integer)
        iPageNumber = PageNumber
    End Sub

    Public Sub setRelativePath(ByVal RelativePath As String)
        sRelativePath = RelativePath
    End Sub

    Public Sub setAndMoveImage(ByVal DocID As Integer, ByVal DocNum As String, ByVal PageNumber As Integer, ByVal RootPath As String, ByVal DepartmentName As String, ByVal RecordingDate As DateTime, ByVal srcFileNamePath As String)
        Dim FileName As String
        Dim FullPath As String

        Me.setDocID(DocID)

        ' Drops one trailing backslash so that joining with a backslash below does not produce a
        ' doubled separator.
        If RootPath.EndsWith("\") Then
            RootPath = RootPath.Substring(0, RootPath.Length - 1)
        End If

        ' The doubled backslashes in the format string become literal backslashes, so the relative
        ' path is the department followed by year, abbreviated month name and two-digit day
        ' folders.
        FullPath = DepartmentName & "\" & Format(RecordingDate, "yyyy\\MMM\\dd")
        Me.setRelativePath(FullPath)
        FullPath = RootPath & "\" & FullPath

        ' Page numbers are zero-padded to four digits, so DocNum A12 with page 7 gives
        ' A12-0007.tif; pages above 9999 are not padded.
        FileName = DocNum & "-" & PageNumber.ToString().PadLeft(4, "0") & ".tif"
        Me.setFileName(FileName)
        ' These values are stored even when the source file turns out to be missing below, so
        ' Validate still reports the intended location.
        Me.setPageNumber(PageNumber)

        'If the directory doesn't exist, create it.
        If IO.File.Exists(srcFileNamePath) Then
            If Not IO.Directory.Exists(FullPath) Then
                IO.Directory.CreateDirectory(FullPath)
            End If

            If frmMain.radCopy.Checked Then
                If IO.File.Exists(FullPath & "\" & FileName) Then
                    Try
                        IO.File.Copy(srcFileNamePath, FullPath & "\" & FileName, True)
                    Catch ex As Exception
                        frmMain.WriteLogEntry("Could not overwrite file " + FileName + ": " + ex.Message)
                    End Try
                Else
                    IO.File.Copy(srcFileNamePath, FullPath & "\" & FileName, True)
                End If
            ElseIf frmMain.radCopySkip.Checked Then
                'Copy the image file

                Try
                    ' Without the overwrite flag, File.Copy throws when the target exists, which
                    ' leaves the existing image in place.
                    IO.File.Copy(srcFileNamePath, FullPath & "\" & FileName)
                Catch ex As Exception
                    frmMain.WriteLogEntry(FileName + " image file already exists")
                End Try
            Else
                'Move the image file
                Try
                    IO.File.Move(srcFileNamePath, FullPath & "\" & FileName)
                Catch ex As Exception
                    frmMain.WriteLogEntry(FileName + " image file could not be moved: " + ex.Message)
                End Try
            End If

        Else
            frmMain.WriteLogEntry(DocNum + " > File not found: " + srcFileNamePath)
        End If

    End Sub

    Public Function Validate() As ConversionStorage.Domain.Image
        Dim Img As New ConversionStorage.Domain.Image

        Img.ID = iID
        Img.DocID = iDocID
        Img.FileName = sFileName
        Img.PageNumber = iPageNumber
        Img.RelativePath = sRelativePath

        Return Img
    End Function
End Class
