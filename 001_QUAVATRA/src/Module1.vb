' Connects to an IMAP server from command-line arguments, shows the folder download form when
' folders are found, and logs out once that form closes.
Option Explicit On

Module Module1

    Public EmlCntr As Long


    ''' <summary>
    ''' Arguments: host port ssl user password folder [search text] [from date].
    ''' </summary>
    Public Sub Main(ByVal args() As String)
        Dim oConImapX As S22.Imap.ImapClient
        Dim oForm As frmImapX

        Try
            ' args(2) is the SSL flag and is passed last. A bad port or flag, or a failed
            ' connection or login, ends the program after a message.
            oConImapX = New S22.Imap.ImapClient(args(0), CInt(args(1)), args(3), args(4), S22.Imap.AuthMethod.Auto, CBool(args(2)))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Genius")
            Exit Sub
        End Try

        oForm = New frmImapX
        ' The search text and since-date are optional trailing arguments that default to empty.
        ' args(5) becomes the output folder.
        If oForm.InitMe(oConImapX, If(args.Length > 6, args(6), ""), If(args.Length > 7, args(7), ""), args(5)) Then
            System.Windows.Forms.Application.Run(oForm)
        End If

        oConImapX.Logout()
    End Sub


End Module
