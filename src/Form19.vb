Public Class Form19
    ''' <summary>
    ''' Same path as Form16, Form20 and Form21; a file saved by any of them makes this skip.
    ''' </summary>
    Dim filePath As String = "C:\Downloads\$Charset_7.png"
    Dim title As String = "CharSet :: By Evnelor"


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If (System.IO.File.Exists(filePath)) Then
            MsgBox("Le fichier existe déjà ! ", MsgBoxStyle.Information, title)
        Else
            ' The success message appears only if this call returns without throwing.
            Try
                My.Computer.Network.DownloadFile(" http://img15.hostingpics.net/pics/961637image18.png", filePath)
                MsgBox("Le fichier a bien étè telechargé !", MsgBoxStyle.Information, title)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, title)
            End Try
        End If
    End Sub
End Class
