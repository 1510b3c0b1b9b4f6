Public Module ScreenCapture

    ''' <summary>
    ''' Saves a JPEG of the primary screen at the given quality (0-100). A screen that can't be read
    ''' leaves no file, which the caller checks.
    ''' </summary>
    Public Sub CaptureScreen(ByVal prmFile As String, ByVal prmQuality As Long)
        Try
            Dim rctScreen As Rectangle = Screen.PrimaryScreen.Bounds
            Using bmp As New Bitmap(rctScreen.Width, rctScreen.Height)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.CopyFromScreen(rctScreen.Location, Point.Empty, rctScreen.Size)
                End Using
                Dim jpeg As Imaging.ImageCodecInfo = Imaging.ImageCodecInfo.GetImageEncoders().First(Function(c) c.FormatID = Imaging.ImageFormat.Jpeg.Guid)
                Using prms As New Imaging.EncoderParameters(1)
                    prms.Param(0) = New Imaging.EncoderParameter(Imaging.Encoder.Quality, prmQuality)
                    ' Through a stream the framework opens, so the path is taken as the program's
                    ' other file calls take it.
                    Using fs As New IO.FileStream(prmFile, IO.FileMode.Create)
                        bmp.Save(fs, jpeg, prms)
                    End Using
                End Using
            End Using
        Catch ex As Exception
        End Try
    End Sub

End Module
