' Stand-in for Utilities.FTP.FTPclient, the FTP client class the program uses to fetch updates (the
' Recursive font in FrmMDI, IO.exe in Frm_ListaVoci). The update server is not rebuilt here, so
' every download fails as one of a file missing on the server does: with the FTP reply 550, and no
' local file written.
Namespace Utilities.FTP

    Public Class FTPclient
        Private ReadOnly mHost As String

        ' No connection is made, so the login is not kept.
        Public Sub New(ByVal host As String, ByVal user As String, ByVal password As String)
            mHost = host
        End Sub

        Public Sub Download(ByVal sourceFilename As String, ByVal localFilename As String, ByVal permitOverwrite As Boolean)
            Throw New Net.WebException("The remote server returned an error: (550) File unavailable: ftp://" & mHost & "/" & sourceFilename, Net.WebExceptionStatus.ProtocolError)
        End Sub
    End Class

End Namespace
