' Stand-in for the Windows Script Host object model (COM IWshRuntimeLibrary): WshShell with its
' SpecialFolders and CreateShortcut, and the shortcut object, whose Save writes a .lnk file in
' the Shell Link binary format (header, link info with the target path, and the description,
' working folder, arguments and icon strings).
Imports System.IO
Imports System.Text

Namespace IWshRuntimeLibrary

    Public Class WshShell

        Public ReadOnly Property SpecialFolders As New IWshCollection

        ''' <summary>
        ''' Returns the shortcut object for PathLink; nothing is written until its Save.
        ''' </summary>
        Public Function CreateShortcut(ByVal PathLink As String) As Object
            Return New IWshShortcut(PathLink)
        End Function
    End Class

    ''' <summary>
    ''' The special folders by their shell name, e.g. "Desktop"; an unknown name gives "".
    ''' </summary>
    Public Class IWshCollection
        Public Function Item(ByRef Index As Object) As Object
            Dim Folder As Environment.SpecialFolder
            If [Enum].TryParse(CStr(Index), True, Folder) Then Return Environment.GetFolderPath(Folder)
            Return String.Empty
        End Function
    End Class

    Public Class IWshShortcut
        Private Const HasLinkInfo As Integer = &H2, HasName As Integer = &H4, HasWorkingDir As Integer = &H10
        Private Const HasArguments As Integer = &H20, HasIconLocation As Integer = &H40, IsUnicode As Integer = &H80

        Public ReadOnly Property FullName As String
        Public Property TargetPath As String = String.Empty
        Public Property Arguments As String = String.Empty
        Public Property Description As String = String.Empty
        Public Property WorkingDirectory As String = String.Empty
        Public Property IconLocation As String = String.Empty
        Public Property WindowStyle As Integer = 1

        Friend Sub New(ByVal PathLink As String)
            FullName = PathLink
        End Sub

        ''' <summary>
        ''' Writes the shortcut file, replacing one that exists. IconLocation is "path, index".
        ''' </summary>
        Public Sub Save()
            Dim IconPath As String = IconLocation
            Dim IconIndex As Integer = 0
            Dim Comma As Integer = IconLocation.LastIndexOf(","c)
            If Comma >= 0 AndAlso Integer.TryParse(IconLocation.Substring(Comma + 1).Trim, IconIndex) Then IconPath = IconLocation.Substring(0, Comma).Trim

            Dim Flags As Integer = IsUnicode
            If TargetPath <> String.Empty Then Flags = Flags Or HasLinkInfo
            If Description <> String.Empty Then Flags = Flags Or HasName
            If WorkingDirectory <> String.Empty Then Flags = Flags Or HasWorkingDir
            If Arguments <> String.Empty Then Flags = Flags Or HasArguments
            If IconPath <> String.Empty Then Flags = Flags Or HasIconLocation

            Using Writer As New BinaryWriter(File.Create(FullName), Encoding.Unicode)
                ' Shell link header: size, class id, flags, attributes, three times, size, icon,
                ' show command, hot key and reserved fields.
                Writer.Write(&H4C)
                Writer.Write(New Guid("00021401-0000-0000-C000-000000000046").ToByteArray)
                Writer.Write(Flags)
                Writer.Write(&H80)
                Dim Target As New FileInfo(TargetPath)
                Dim Times() As Long = {0, 0, 0}
                Dim Size As Integer = 0
                If TargetPath <> String.Empty AndAlso Target.Exists Then
                    Times = {Target.CreationTimeUtc.ToFileTimeUtc, Target.LastAccessTimeUtc.ToFileTimeUtc, Target.LastWriteTimeUtc.ToFileTimeUtc}
                    Size = CInt(Math.Min(Target.Length, Integer.MaxValue))
                End If
                For Each Time As Long In Times
                    Writer.Write(Time)
                Next
                Writer.Write(Size)
                Writer.Write(IconIndex)
                Writer.Write(If(WindowStyle = 3 OrElse WindowStyle = 7, WindowStyle, 1))
                Writer.Write(CShort(0))
                Writer.Write(CShort(0))
                Writer.Write(0L)

                If (Flags And HasLinkInfo) <> 0 Then
                    ' Link info: a fixed volume with no label, then the target as local base path.
                    Dim BasePath() As Byte = Encoding.Default.GetBytes(TargetPath & vbNullChar)
                    Dim VolumeIdSize As Integer = &H11
                    Writer.Write(&H1C + VolumeIdSize + BasePath.Length + 1)
                    Writer.Write(&H1C)
                    Writer.Write(1)
                    Writer.Write(&H1C)
                    Writer.Write(&H1C + VolumeIdSize)
                    Writer.Write(0)
                    Writer.Write(&H1C + VolumeIdSize + BasePath.Length)
                    Writer.Write(VolumeIdSize)
                    Writer.Write(3)
                    Writer.Write(0)
                    Writer.Write(&H10)
                    Writer.Write(CByte(0))
                    Writer.Write(BasePath)
                    Writer.Write(CByte(0))
                End If

                For Each Value As String In {Description, WorkingDirectory, Arguments, IconPath}
                    If Value <> String.Empty Then
                        Writer.Write(CShort(Value.Length))
                        Writer.Write(Encoding.Unicode.GetBytes(Value))
                    End If
                Next
                Writer.Write(0)
            End Using
        End Sub
    End Class

End Namespace
