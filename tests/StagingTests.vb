Imports System.DirectoryServices.ActiveDirectory
Imports System.IO
Imports Ellerix.Migration.Staging
Imports Xunit

''' <summary>019: the agreement files and the user database as the engine reads them back.</summary>
Public Class StagingTests

    Private Shared Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "staging-" & Guid.NewGuid.ToString("N"))).FullName
    End Function

    <Fact>
    Public Sub OptionsAndPropsSavedByTheWizardClassesLoadAsTheEngineReadsThem()
        Dim folder = NewFolder()
        Dim saved As New options
        saved.SourceCreds = New NetCredential With {.ServerName = "dc1.source.test", .Domain = "SOURCE", .Username = "admin", .Password = "s3cret"}
        saved.SourceFilter.SearchType = iBase.FilterSearchType.MailEnabledGroup
        saved.SourceFilter.ExcludeHiddenFromAddressBook = True
        saved.SerializeToFile(Path.Combine(folder, "options.dat"))
        Dim props As New PropsCollection
        props.Add(New Synch_Property("department", ActiveDirectorySyntax.DirectoryString, False, True, True) With {.IsEnabled = True})
        props.SerializeToFile(Path.Combine(folder, "props.dat"))

        Dim loaded = options.DeSerializeFromFile(Path.Combine(folder, "options.dat"))
        Dim loadedProps As New PropsCollection
        loadedProps.DeSerializeFromFile(Path.Combine(folder, "props.dat"))

        Assert.Equal("s3cret", loaded.SourceCreds.Password)
        Assert.Equal("(&(&(objectCategory=group)(mailnickname=*))(!msExchHideFromAddressLists=TRUE))", loaded.SourceFilter.ResolvedProductionFilter(False))
        Assert.True(loadedProps.findPropByName("Department").IsEnabled)
    End Sub

    <Fact>
    Public Sub UsersDataWrittenWithSchemaSelectsTypedRowsByGuid()
        Dim file = Path.Combine(NewFolder(), "users.data")
        Dim id = Guid.NewGuid
        Dim db As New DS_SynchObjectDataBase
        Dim row As DS_SynchObjectDataBase.Ts_SynchDatabaseRow = db.Ts_SynchDatabase.Rows.Add()
        row.SourceGUID = id
        row.SourceDistinguishedName = "CN=O'Brien,DC=source,DC=test"
        row.LastUpdated = Date.Now
        row.uSNChanged = 4711
        db.WriteXml(file, XmlWriteMode.WriteSchema)

        Dim read As New DS_SynchObjectDataBase
        read.ReadXml(file)
        Dim rows As DS_SynchObjectDataBase.Ts_SynchDatabaseRow() = read.Ts_SynchDatabase.Select("SourceGUID = '" & id.ToString & "'")

        Assert.Equal(4711L, rows.Single().uSNChanged)
        Assert.Equal("CN=O'Brien,DC=source,DC=test", rows.Single().SourceDistinguishedName)
    End Sub

End Class
