' Reads named pictures from one binary file when constructed and then serves them by name. The
' constructor stores the path and calls LoadFromFile. That method reads an Int32 count and then,
' for each entry, a name, an Int32 byte length and that many image bytes. It decodes each
' non-empty image, scales it with Scale_Bitmap and keeps it in picDataList, which GetPicture
' searches. Exceptions are shown in a message box rather than passed to the caller.
Namespace Start
Class PictureReader

    Public Class PictureData
        Public name As String = ""
        Public pic As Bitmap = Nothing
        Public Sub New(name As String, pic As Bitmap)
            Me.name = name
            Me.pic = pic
        End Sub
    End Class

    Private pathName As String = ""

    Private picDataList As New List(Of PictureData)


    Public Sub New(pathName As String)
        Me.pathName = pathName

        LoadFromFile()

    End Sub

    Private Sub LoadFromFile()
        Try
            ' Abrufen der Daten aus einer Datei 
            Using fs As New IO.FileStream(pathName, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Read)
                Using binReader As New IO.BinaryReader(fs)
                    Dim count As Integer = binReader.ReadInt32
                    Dim i As Integer = 0
                    While i < count
                        Dim name As String = binReader.ReadString()
                        Dim bmpLength As Integer = binReader.ReadInt32
                        Dim bytes As Byte() = binReader.ReadBytes(bmpLength)
                        Dim Bild As Bitmap = Nothing
                        ' Entries with length zero are never added to the list, so GetPicture
                        ' returns Nothing for their names.
                        If bmpLength > 0 Then
                            Using ms As New System.IO.MemoryStream
                                ms.Write(bytes, 0, bmpLength)
                                ms.Position = 0
                                Using src As Image = Image.FromStream(ms)
                                    ' The factor is Scale_Import divided by ten, so a value of 5
                                    ' turns a 200x100 image into 100x50.
                                    Bild = Scale_Bitmap(TryCast(src, Bitmap), VB_Version.Scale_Import / 10)
                                End Using
                                picDataList.Add(New PictureData(name, Bild))
                            End Using
                        End If
                        ' Advances the entry counter by one.
                        Math.Max(System.Threading.Interlocked.Increment(i), i - 1)

                    End While

                    binReader.Close()
                End Using
                fs.Close()
            End Using


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Function GetPicture(name As String) As Bitmap
        Try

            For Each PicData In picDataList
                ' The comparison is case-sensitive, and the first matching entry wins when names
                ' repeat.
                If String.Compare(name, PicData.name) = 0 Then
                    Return PicData.pic
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return Nothing
    End Function

    Private Function Scale_Bitmap(ByVal pic As Bitmap, Scale As Single) As Bitmap
        ' CInt rounds half to even, so 3 * 0.5 gives 2 and 5 * 0.5 gives 2.
        Dim new_width As Integer = CInt(pic.Width * Scale)
        Dim new_height As Integer = CInt(pic.Height * Scale)
        Dim new_bm As New Bitmap(new_width, new_height)
        Using gr As Graphics = Graphics.FromImage(new_bm)
            gr.DrawImage(pic, 0, 0, new_bm.Width, new_bm.Height)
        End Using
        Return new_bm
    End Function
End Class
End Namespace
