''' <summary>
''' A serializable list of ProfileUpdate records. GetUpdates fills it by reading each file that
''' matches a pattern in a folder and then deleting that file. GetCounts, FillUltraDataSource and
''' GetListViewItems read the same list to count entries by status, fill a grid source, or build
''' list view items. SaveToFile and LoadFromFile store and reload the whole list. The loops cast
''' every element to ProfileUpdate, so other objects in the list make them throw.
''' </summary>
<Serializable()> _
Public Class ProfileUpdates
    Inherits ArrayList
    Public Overloads Overrides Property Item(ByVal index As Integer) As Object
        Get
            Return MyBase.Item(index)
        End Get
        Set(ByVal Value As Object)
            MyBase.Item(index) = Value
        End Set
    End Property
    Public ReadOnly Property ContainsUpdate(ByVal FileName As String) As Boolean
        Get
            For Each upd As ProfileUpdate In Me
                ' Both sides are uppercased, so the path match ignores case but must otherwise be
                ' exact.
                If upd.DataPath.ToUpper = FileName.ToUpper Then Return True
            Next
            Return False
        End Get
    End Property

    Function GetUpdates(ByVal Dir As String, Optional ByVal ClearExisting As Boolean = True, Optional ByVal Filter As String = "idx.*") As Integer
        ' An empty folder name returns 0 and leaves the current entries untouched.
        If Dir = String.Empty Then GetUpdates = 0 : Exit Function
        If IO.Directory.Exists(Dir) Then
            Dim dp As New IO.DirectoryInfo(Dir)
            Dim Fyls As IO.FileSystemInfo() = dp.GetFileSystemInfos(Filter)

            If Not (Fyls Is Nothing) AndAlso Fyls.Length > 0 Then
                Dim MyArray As New ArrayList()
                For Each IdxFile As IO.FileSystemInfo In Fyls
                    If IdxFile.Attributes <> IO.FileAttributes.Directory Then
                        MyArray.Add(New ProfileUpdate(IdxFile))
                        ' Each file is deleted right after it is read, so it is picked up by only
                        ' one call.
                        IdxFile.Delete()
                    End If
                Next

                If (Not MyArray Is Nothing) AndAlso MyArray.Count > 0 Then
                    ' Old entries are cleared only when new files were found, and the return value
                    ' is the full list size. With 3 old entries, 2 new files and ClearExisting
                    ' False, the call returns 5.
                    If ClearExisting Then Clear()
                    AddRange(MyArray.ToArray)
                    GetUpdates = MyBase.Count
                Else
                    GetUpdates = 0
                End If
            Else : GetUpdates = 0
            End If
        Else : GetUpdates = 0
        End If
    End Function

    Function GetCounts(ByVal Type As ProfileUpdateStatus) As Integer
        Dim cnt As Integer = 0
        For Each piClass As ProfileUpdate In Me
            ' Passing All counts every entry whatever its status.
            If Type = ProfileUpdateStatus.All Then
                cnt += 1
            Else
                If piClass.Status = Type Then cnt += 1
            End If
        Next
        Return cnt
    End Function

    Sub FillUltraDataSource(ByRef SourceDs As Infragistics.Win.UltraWinDataSource.UltraDataSource)
        ' Any exception is swallowed, and rows added before the failure stay in SourceDs.
        Try
            For Each piC As ProfileUpdate In Me
                ' Column indexes 0 to 5 must match the columns of the data source's band; column 5
                ' holds the record itself.
                Dim row As Infragistics.Win.UltraWinDataSource.UltraDataRow = SourceDs.Rows.Add(False, True)
                row(0) = piC.Workstation
                row(1) = piC.ProfileName
                row(2) = piC.UserName
                row(3) = piC.StatusDateUTC.ToLocalTime
                row(4) = [Enum].GetName(GetType(ProfileUpdateStatus), piC.Status)
                row(5) = piC
            Next
        Catch e As Exception
        End Try
    End Sub
    Function GetListViewItems(ByVal OK_Image As Object, ByVal Failed_Image As Object, ByVal Type As ProfileUpdateStatus) As [Array]
        Dim LvItms As New ArrayList
        For Each piC As ProfileUpdate In Me
            Dim subItems As Infragistics.Win.UltraWinListView.UltraListViewSubItem() = Nothing
            ' A Type other than All, Success or Failed leaves subItems empty, so the result array
            ' is empty.
            If Type = ProfileUpdateStatus.All Then
                subItems = piC.DoLVView
            ElseIf Type = ProfileUpdateStatus.Success Then
                If piC.Status = ProfileUpdateStatus.Success Then subItems = piC.DoLVView
            ElseIf Type = ProfileUpdateStatus.Failed Then
                If piC.Status = ProfileUpdateStatus.Failed Then subItems = piC.DoLVView
            End If

            If Not subItems Is Nothing Then
                Dim itm As New Infragistics.Win.UltraWinListView.UltraListViewItem(piC.Workstation, subItems)
                itm.Tag = piC
                ' Images are set only when both are supplied. Any status other than Success gets
                ' Failed_Image.
                If Not (OK_Image Is Nothing) AndAlso Not (Failed_Image Is Nothing) Then
                    If piC.Status = ProfileUpdateStatus.Success Then
                        itm.Appearance.Image = OK_Image
                    Else : itm.Appearance.Image = Failed_Image
                    End If
                End If
                LvItms.Add(itm)
            End If
        Next
        GetListViewItems = LvItms.ToArray(GetType(Infragistics.Win.UltraWinListView.UltraListViewItem))
        LvItms.Clear()
    End Function

    Sub SaveToFile(ByVal file As String)
        SerializeToFile(Me, file)
    End Sub
    Shared Function LoadFromFile(ByVal file As String) As ProfileUpdates
        Return DeSerializeFromFile(file)
    End Function
End Class
