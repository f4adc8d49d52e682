' Stand-in for the Windows Script Host's COM objects, which are not on this host: WshShell and
' WshShortcut with the target of a shortcut, read from the .lnk file's own bytes (the Shell Link
' format's LinkInfo local base path).
Imports System.IO
Imports System.Text

Namespace Global.IWshRuntimeLibrary

    Public Class WshShell
        Public Function CreateShortcut(ByVal PathLink As String) As WshShortcut
            Return New WshShortcut(PathLink)
        End Function
    End Class

    Public Class WshShortcut
        Private Const HeaderSize As Integer = &H4C
        Private Const HasLinkTargetIDList As Integer = &H1
        Private Const HasLinkInfo As Integer = &H2
        Private Const VolumeIDAndLocalBasePath As Integer = &H1

        Public ReadOnly FullName As String

        ''' <summary>
        ''' The target's path; empty when the file is no shortcut or names no local path, as
        ''' Windows Script Host gives it.
        ''' </summary>
        Public ReadOnly Property TargetPath As String

        Public Sub New(ByVal PathLink As String)
            FullName = PathLink
            _TargetPath = ""
            If Not File.Exists(PathLink) Then Return
            Dim data As Byte() = File.ReadAllBytes(PathLink)
            If data.Length < HeaderSize OrElse BitConverter.ToInt32(data, 0) <> HeaderSize Then Return
            Dim flags As Integer = BitConverter.ToInt32(data, &H14)
            Dim pos As Integer = HeaderSize
            If (flags And HasLinkTargetIDList) <> 0 Then pos += 2 + BitConverter.ToUInt16(data, pos)
            If (flags And HasLinkInfo) = 0 OrElse pos + 28 > data.Length Then Return
            Dim infoHeaderSize As Integer = BitConverter.ToInt32(data, pos + 4)
            If (BitConverter.ToInt32(data, pos + 8) And VolumeIDAndLocalBasePath) = 0 Then Return
            If infoHeaderSize >= &H24 Then
                _TargetPath = ReadString(data, pos + BitConverter.ToInt32(data, pos + 28), Encoding.Unicode) &
                              ReadString(data, pos + BitConverter.ToInt32(data, pos + 32), Encoding.Unicode)
            Else
                _TargetPath = ReadString(data, pos + BitConverter.ToInt32(data, pos + 16), Encoding.Default) &
                              ReadString(data, pos + BitConverter.ToInt32(data, pos + 24), Encoding.Default)
            End If
        End Sub

        ''' <summary>The NUL-ended string at offset, one or two bytes a character.</summary>
        Private Shared Function ReadString(ByVal data As Byte(), ByVal offset As Integer, ByVal enc As Encoding) As String
            Dim width As Integer = If(enc Is Encoding.Unicode, 2, 1)
            Dim length As Integer = 0
            Do While offset + length + width <= data.Length AndAlso (data(offset + length) <> 0 OrElse (width = 2 AndAlso data(offset + length + 1) <> 0))
                length += width
            Loop
            Return enc.GetString(data, offset, length)
        End Function
    End Class

End Namespace

Namespace Global.Shell32

    ''' <summary>
    ''' Stand-in for the shell's "Shell.Application" object: FileRun shows a plain Run dialog that
    ''' starts what is typed.
    ''' </summary>
    <Runtime.InteropServices.ProgId("Shell.Application")>
    Public Class ShellApplication
        Public Sub FileRun()
            Dim command As String = Microsoft.VisualBasic.Interaction.InputBox("Type the name of a program, folder or document to open.", "Run")
            If command <> "" Then Process.Start(command)
        End Sub
    End Class

End Namespace
