' Stand-in for the Windows Script Host shortcut object (IWshRuntimeLibrary), which is COM and
' not available under Mono. It reads and writes real Shell Link (.lnk) files: the target path
' from LinkInfo, and the arguments as string data.

Public Class WshShell
    Public Function CreateShortcut(PathLink As String) As IWshShortcut
        Dim shortcut As New IWshShortcut(PathLink)
        If File.Exists(PathLink) Then shortcut.Read()
        Return shortcut
    End Function
End Class

''' <summary>Stands in for the shortcut interface: the members the program calls.</summary>
Public Class IWshShortcut
    Private Const HasLinkTargetIDList As Integer = &H1
    Private Const HasLinkInfo As Integer = &H2
    Private Const HasArguments As Integer = &H20
    Private Const IsUnicode As Integer = &H80
    Private Shared ReadOnly LinkClsid As New Guid("00021401-0000-0000-C000-000000000046")

    Private ReadOnly _fullName As String
    Public Property TargetPath As String = ""
    Public Property Arguments As String = ""

    Friend Sub New(fullName As String)
        _fullName = fullName
    End Sub

    ''' <summary>
    ''' Only TargetPath is filled in here, and only from a LinkInfo local base path plus suffix;
    ''' Arguments stays empty for an existing link, unlike the Windows Script Host shortcut, which
    ''' loads the stored arguments as well.
    ''' </summary>
    Friend Sub Read()
        Using reader As New BinaryReader(File.OpenRead(_fullName))
            If reader.ReadInt32() <> &H4C OrElse New Guid(reader.ReadBytes(16)) <> LinkClsid Then
                Throw New InvalidDataException("Not a shell link: " & _fullName)
            End If
            Dim flags As Integer = reader.ReadInt32()
            reader.BaseStream.Position = &H4C
            If (flags And HasLinkTargetIDList) <> 0 Then reader.BaseStream.Position += reader.ReadUInt16()
            If (flags And HasLinkInfo) = 0 Then Return
            Dim start As Long = reader.BaseStream.Position
            reader.ReadInt32()
            reader.ReadInt32()
            Dim infoFlags As Integer = reader.ReadInt32()
            reader.ReadInt32()
            Dim basePathOffset As Integer = reader.ReadInt32()
            reader.ReadInt32()
            Dim suffixOffset As Integer = reader.ReadInt32()
            If (infoFlags And 1) <> 0 Then
                TargetPath = ReadAnsi(reader, start + basePathOffset) & ReadAnsi(reader, start + suffixOffset)
            End If
        End Using
    End Sub

    Private Shared Function ReadAnsi(reader As BinaryReader, position As Long) As String
        reader.BaseStream.Position = position
        Dim bytes As New List(Of Byte)
        Dim b As Byte = reader.ReadByte()
        While b <> 0
            bytes.Add(b)
            b = reader.ReadByte()
        End While
        Return Encoding.Default.GetString(bytes.ToArray())
    End Function

    Public Sub Save()
        Dim basePath As Byte() = Encoding.Default.GetBytes(TargetPath)
        Dim flags As Integer = HasLinkInfo Or IsUnicode
        If Arguments <> "" Then flags = flags Or HasArguments
        Using writer As New BinaryWriter(File.Create(_fullName))
            ' Header: size, CLSID, flags, attributes, three times, size, icon, show command, hot key, reserved.
            writer.Write(&H4C)
            writer.Write(LinkClsid.ToByteArray())
            writer.Write(flags)
            writer.Write(0)
            writer.Write(New Byte(23) {})
            writer.Write(0)
            writer.Write(0)
            writer.Write(1)
            writer.Write(New Byte(11) {})
            ' LinkInfo: header, an empty fixed-drive VolumeID, the local base path, an empty suffix.
            Dim basePathOffset As Integer = &H1C + 17
            writer.Write(basePathOffset + basePath.Length + 2)
            writer.Write(&H1C)
            writer.Write(1)
            writer.Write(&H1C)
            writer.Write(basePathOffset)
            writer.Write(0)
            writer.Write(basePathOffset + basePath.Length + 1)
            writer.Write(17)
            writer.Write(3)
            writer.Write(0)
            writer.Write(&H10)
            writer.Write(CByte(0))
            writer.Write(basePath)
            writer.Write(New Byte(1) {})
            If Arguments <> "" Then
                writer.Write(CUShort(Arguments.Length))
                writer.Write(Encoding.Unicode.GetBytes(Arguments))
            End If
            writer.Write(0)
        End Using
    End Sub
End Class
