Imports System.IO

''' <summary>
''' Reads the RIFF header of an AVI file: getFrames returns its frame count and leaves the frame
''' rate and the picture size of that same file in frameRate, movieWidth and movieHeight.
''' A file that is not a readable AVI gives "#Error#" and a frame rate of 0.
''' </summary>
Module AviInfo

    Public frameRate As Double
    Public movieWidth As Integer
    Public movieHeight As Integer

    Public Function getFrames(ByVal ficheiro As String) As String
        frameRate = 0
        movieWidth = 0
        movieHeight = 0
        Try
            Using leitor As New BinaryReader(File.OpenRead(ficheiro))
                If Text.Encoding.ASCII.GetString(leitor.ReadBytes(4)) <> "RIFF" Then Return "#Error#"
                leitor.ReadInt32()
                If Text.Encoding.ASCII.GetString(leitor.ReadBytes(4)) <> "AVI " Then Return "#Error#"
                Dim frames As Long = 0
                Dim framesODML As Long = 0
                Dim fim As Long = leitor.BaseStream.Length
                Dim videoLido As Boolean = False
                ' Walks the chunks of the header list (hdrl) and its stream lists (strl, odml);
                ' the movie data (movi) ends the walk.
                Do While leitor.BaseStream.Position + 8 <= fim
                    Dim id As String = Text.Encoding.ASCII.GetString(leitor.ReadBytes(4))
                    Dim tamanho As Long = leitor.ReadUInt32()
                    Dim inicio As Long = leitor.BaseStream.Position
                    If id = "LIST" Then
                        Dim tipo As String = Text.Encoding.ASCII.GetString(leitor.ReadBytes(4))
                        If tipo = "movi" Then Exit Do
                        If tipo = "hdrl" Or tipo = "strl" Or tipo = "odml" Then Continue Do
                    ElseIf id = "avih" Then
                        leitor.ReadBytes(16)
                        frames = leitor.ReadUInt32()
                        leitor.ReadBytes(12)
                        movieWidth = leitor.ReadInt32()
                        movieHeight = leitor.ReadInt32()
                    ElseIf id = "strh" And Not videoLido Then
                        If Text.Encoding.ASCII.GetString(leitor.ReadBytes(4)) = "vids" Then
                            leitor.ReadBytes(16)
                            Dim escala As UInteger = leitor.ReadUInt32()
                            Dim taxa As UInteger = leitor.ReadUInt32()
                            If escala > 0 Then frameRate = Math.Round(taxa / escala, 3)
                            videoLido = True
                        End If
                    ElseIf id = "dmlh" Then
                        framesODML = leitor.ReadUInt32()
                    End If
                    leitor.BaseStream.Position = inicio + tamanho + (tamanho And 1)
                Loop
                ' Past 1 GB (OpenDML) the main header counts only the first part of the file.
                If framesODML > frames Then frames = framesODML
                If frameRate = 0 Then Return "#Error#"
                Return frames.ToString
            End Using
        Catch
            frameRate = 0
            Return "#Error#"
        End Try
    End Function

End Module
