Imports System.Globalization
Imports System.Security
Imports Xunit

Public Class FZTests

    Public Enum Shade As Short
        Light = 3
        Dark = 7
    End Enum

    Public Structure Spot
        Public X As Integer
        Public Label As String
        Public Tone As Shade
    End Structure

    Public Class Node
        Public Name As String
        Public NextNode As Node
        Public Children As New List(Of Node)
    End Class

    Public Class Base
        Private _hidden As Integer
        Public Property Hidden As Integer
            Get
                Return _hidden
            End Get
            Set(value As Integer)
                _hidden = value
            End Set
        End Property
    End Class

    Public Class Holder
        Inherits Base
        Public Flag As Boolean, Small As SByte, Letter As Char, Count As Integer, Big As ULong, Ratio As Double, Money As Decimal, Stamp As Date, Id As Guid
        Public Text As String, SameText As String, Kind As Type, Link As Uri, Culture As CultureInfo, Tone As Shade, Place As Spot
        Public Bytes As Byte(), Letters As Char(), Words As String(), Numbers As Integer(), SameNumbers As Integer(), Dates As Date(), Kinds As Type(), Places As Spot()
        Public Mixed As Object(), Table As Dictionary(Of String, Object), Tree As Node, Failure As Exception
        <Ignore()> Public Skipped As String
    End Class

    Private Shared Function RoundTrip(ByVal value As Object, Optional ByVal compress As Boolean = True) As Object
        Return FZ.Thaw(FZ.Freeze(value, compress).ToArray)
    End Function

    <Fact>
    Public Sub ScalarsThawAsTheyWereFrozen()
        Dim values As Object() = {True, CByte(5), CSByte(-5), "x"c, CShort(-7), 42, 9999999999L, CUShort(7), 7UI, ULong.MaxValue, 1.5F, 2.25R, 3.1D,
                                  #1/2/2003#, Guid.NewGuid, "text", Shade.Dark, New Spot With {.X = 3, .Label = "p", .Tone = Shade.Light},
                                  New Uri("http://localhost/x"), CultureInfo.GetCultureInfo("fr-FR"), GetType(Node)}
        For Each compress In {True, False}
            For Each value In values
                Assert.Equal(value, RoundTrip(value, compress))
            Next
            Assert.Equal(values, DirectCast(RoundTrip(values, compress), Object()))
        Next
    End Sub

    <Fact>
    Public Sub TypedArraysThawAloneAndInsideObjectArrays()
        Dim arrays As Object() = {New Byte() {1, 2}, New SByte() {-1}, New Char() {"a"c, "b"c}, New Boolean() {True, False}, New String() {"a", "b", "a"}, New String() {"c", Nothing, "c"},
                                  New Short() {1}, New Integer() {1, 2}, New Long() {3}, New UShort() {4}, New UInteger() {5}, New ULong() {6}, New Single() {1.5F},
                                  New Double() {2.5}, New Decimal() {1.1D}, New Date() {#3/4/2005#}, New Guid() {Guid.NewGuid}, New Type() {GetType(String), GetType(Node)}, New Type() {Nothing, GetType(Node)},
                                  New Spot() {New Spot With {.X = 1, .Label = "a"}}, New Object() {CByte(1), CByte(2)}, New Object() {"in", 2, Nothing}}
        Dim nested = DirectCast(RoundTrip(arrays), Object())
        For i As Integer = 0 To arrays.Length - 1
            Dim alone = RoundTrip(arrays(i))
            Assert.Equal(arrays(i).GetType, alone.GetType)
            Assert.Equal(DirectCast(arrays(i), IEnumerable), DirectCast(alone, IEnumerable))
            Assert.Equal(DirectCast(arrays(i), IEnumerable), DirectCast(nested(i), IEnumerable))
        Next
    End Sub

    <Fact>
    Public Sub ObjectGraphKeepsFieldsReferencesAndCycles()
        Dim first As New Node With {.Name = "first"}
        Dim second As New Node With {.Name = "second", .NextNode = first}
        first.NextNode = second
        first.Children.Add(second)
        Dim h As New Holder With {.Flag = True, .Small = -2, .Letter = "q"c, .Count = 4, .Big = 8, .Ratio = 10.5, .Money = 11.5D, .Stamp = #5/6/2007#,
                                  .Id = Guid.NewGuid, .Text = "shared", .Kind = GetType(Node), .Link = New Uri("http://h/"),
                                  .Culture = CultureInfo.GetCultureInfo("de-DE"), .Tone = Shade.Dark, .Place = New Spot With {.X = 1, .Label = "pp"},
                                  .Bytes = {1, 2, 3}, .Letters = "abc".ToCharArray, .Words = {"x", Nothing, "shared"}, .Numbers = {2}, .Dates = {#1/1/2001#},
                                  .Kinds = {GetType(Integer), Nothing}, .Tree = first, .Skipped = "not frozen", .Hidden = 77}
        h.SameText = h.Text
        h.SameNumbers = h.Numbers
        h.Places = {h.Place}
        h.Mixed = {1, "shared", first, second, Nothing, GetType(String), GetType(String), Shade.Light}
        h.Table = New Dictionary(Of String, Object) From {{"one", 1}, {"node", first}}
        Try
            Throw New InvalidOperationException("outer", New ArgumentException("inner"))
        Catch ex As Exception
            h.Failure = ex
        End Try

        Dim r = DirectCast(RoundTrip(h), Holder)

        Assert.Equal({CObj(True), CSByte(-2), "q"c, 4, 8UL, 10.5, 11.5D, #5/6/2007#, h.Id}, {CObj(r.Flag), r.Small, r.Letter, r.Count, r.Big, r.Ratio, r.Money, r.Stamp, r.Id})
        Assert.Equal({CObj("shared"), "shared", GetType(Node), h.Link, h.Culture, Shade.Dark, h.Place, 77}, {CObj(r.Text), r.SameText, r.Kind, r.Link, r.Culture, r.Tone, r.Place, r.Hidden})
        Assert.Equal(h.Bytes, r.Bytes)
        Assert.Equal("abc", New String(r.Letters))
        Assert.Equal(h.Words, r.Words)
        Assert.Same(r.Numbers, r.SameNumbers)
        Assert.Equal(h.Dates, r.Dates)
        Assert.Equal(h.Kinds, r.Kinds)
        Assert.Equal(h.Places, r.Places)
        Assert.Null(r.Skipped)
        Dim thawedFirst = r.Tree
        Assert.Same(thawedFirst, thawedFirst.NextNode.NextNode)
        Assert.Same(thawedFirst.NextNode, thawedFirst.Children(0))
        Assert.Same(thawedFirst, r.Mixed(2))
        Assert.Same(thawedFirst.NextNode, r.Mixed(3))
        Assert.Equal({CObj(1), "shared", Nothing, GetType(String), GetType(String), Shade.Light}, {r.Mixed(0), r.Mixed(1), r.Mixed(4), r.Mixed(5), r.Mixed(6), r.Mixed(7)})
        Assert.Equal(1, r.Table("one"))
        Assert.Same(thawedFirst, r.Table("node"))
        Assert.IsType(Of InvalidOperationException)(r.Failure)
        Assert.Equal("outer", r.Failure.Message)
        Assert.Equal("inner", r.Failure.InnerException.Message)
    End Sub

    <Fact>
    Public Sub SecureStringsAreEncryptedAndThawBack()
        Dim secret As New SecureString
        For Each c In "p@ss word" : secret.AppendChar(c) : Next
        Dim h As New Holder With {.Mixed = {secret, secret}, .Table = New Dictionary(Of String, Object) From {{"pw", secret}}}
        For Each value In {CObj(secret), h}
            Dim frozen = FZ.Freeze(value, False).ToArray
            Assert.DoesNotContain("p@ss word", Text.Encoding.UTF8.GetString(frozen))
            Dim thawed = FZ.Thaw(frozen)
            If TypeOf thawed Is Holder Then
                Dim r = DirectCast(thawed, Holder)
                Assert.Same(r.Mixed(0), r.Mixed(1))
                Assert.Same(r.Mixed(0), r.Table("pw"))
                thawed = r.Mixed(0)
            End If
            Assert.Equal("p@ss word", New Net.NetworkCredential("", DirectCast(thawed, SecureString)).Password)
        Next
    End Sub

    <Fact>
    Public Sub CompressedOutputIsLzmaAndUncompressedIsMarked()
        Dim text As New String("z"c, 100000)
        Dim compressed = FZ.Freeze(text, True).ToArray
        Dim plain = FZ.Freeze(text, False).ToArray
        Assert.True(compressed.Length < 1000)
        Assert.Equal("UNCOMPRESSED", System.Text.Encoding.ASCII.GetString(plain, 0, 12))
        Assert.NotEqual("UNCOMPRESSED", System.Text.Encoding.ASCII.GetString(compressed, 0, 12))
        Assert.Equal(text, FZ.Thaw(compressed))
        Assert.Equal(text, FZ.Thaw(plain))
        Assert.Equal(text, FZ.Thaw(Of String)(New IO.MemoryStream(compressed)))
    End Sub

    Public Class NoDefaultConstructor
        Public Sub New(ByVal a As Object, ByVal b As Object)
        End Sub
    End Class

    <Fact>
    Public Sub RefusedAndIgnoredTypes()
        Assert.Throws(Of UnsupportedAssemblyException)(Sub() FZ.Freeze(New Holder, False, New HashSet(Of String) From {"mscorlib"}))
        Assert.Throws(Of NotSupportedException)(Sub() FZ.Freeze(New NoDefaultConstructor(1, 2)))
        FZ.IgnoredTypeNames.Add(GetType(NoDefaultConstructor).FullName)
        Try
            Dim r = DirectCast(RoundTrip(New Holder With {.Mixed = {New NoDefaultConstructor(1, 2), 5}}), Holder)
            Assert.Null(r.Mixed(0))
            Assert.Equal(5, r.Mixed(1))
        Finally
            FZ.IgnoredTypeNames.Remove(GetType(NoDefaultConstructor).FullName)
        End Try
    End Sub

End Class
