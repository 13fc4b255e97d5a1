''' <summary>
''' Writes 16-bit stereo 44100 Hz PCM RIFF wave files of silence for the tests.
''' </summary>
Module WaveFile
    Function Make(ByVal Seconds As Double) As String
        Dim FilePath As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".wav")
        ' The frame count is rounded to a whole number, and each frame is 4 bytes. For 0.5 s that
        ' gives 22050 × 4 = 88200.
        Dim DataBytes As Integer = CInt(Seconds * 44100) * 4
        Using Writer As New IO.BinaryWriter(IO.File.Create(FilePath))
            Writer.Write(Text.Encoding.ASCII.GetBytes("RIFF"))
            ' The RIFF size is the file length less 8: the 36 header bytes that follow plus the
            ' data.
            Writer.Write(36 + DataBytes)
            Writer.Write(Text.Encoding.ASCII.GetBytes("WAVEfmt "))
            Writer.Write(16)
            Writer.Write(CShort(1))
            Writer.Write(CShort(2))
            Writer.Write(44100)
            ' The byte rate is 44100 × 4, followed by a block align of 4 and 16 bits per sample.
            ' These match the format 1 (PCM) and 2 channels written above.
            Writer.Write(176400)
            Writer.Write(CShort(4))
            Writer.Write(CShort(16))
            Writer.Write(Text.Encoding.ASCII.GetBytes("data"))
            Writer.Write(DataBytes)
            Writer.Write(New Byte(DataBytes - 1) {})
        End Using
        Return FilePath
    End Function
End Module
