Imports System.IO
Imports Xunit
Imports brinonex.data
Imports brinonex.datafile.favorites.yugioh
Imports brinonex.datafile.rulings.yugioh

Public Class DataFileTests
    Implements IDisposable

    Private ReadOnly m_dir As String = Path.Combine(Path.GetTempPath(), "ronin-tests-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_dir, True)
    End Sub

    <Fact>
    Public Sub FavoritesFolders_AndCards_SurviveReopen()
        Dim file As String = Path.Combine(m_dir, "favorites.ydf")
        Dim card As Guid = Guid.NewGuid()
        Dim favs As CFavorites = CFavoritesFile.Open(file, True)
        Assert.Equal("My Favorites", favs.Default)

        favs.Add("Decks").Add(card)
        favs.Add("Trades").Add(card)
        favs("Trades").Remove(card)
        favs("Decks").Rename("Zoo")
        favs("Zoo").SetDefault()
        favs.Dispose()

        favs = CFavoritesFile.Open(file, True)
        Dim names As New List(Of String)
        For Each folder As CFavoritesFolder In favs
            names.Add(folder.Name)
        Next
        Assert.Equal(New String() {"My Favorites", "Trades", "Zoo"}, names.ToArray())
        Assert.True(favs("Zoo").Contains(card))
        Assert.Equal(0, favs("Trades").Count)
        Assert.Equal("Zoo", favs.Default)
        Assert.False(favs("My Favorites").Default)

        favs.Remove("Zoo")
        Assert.False(favs.Contains("Zoo"))
        Assert.Equal("My Favorites", favs.Default)
        favs.Dispose()
    End Sub

    <Fact>
    Public Sub FavoritesFile_NotADataFile_IsRecreated()
        Dim file As String = Path.Combine(m_dir, "favorites.ydf")
        IO.File.WriteAllText(file, "this is not a data file, just some text that is long enough")

        Dim favs As CFavorites = CFavoritesFile.Open(file)
        Assert.Equal(1, favs.Count)
        Assert.Equal("My Favorites", favs.Default)
        favs.Dispose()
    End Sub

    <Fact>
    Public Sub Md5_OfAFile_IsItsHexDigest()
        Dim file As String = Path.Combine(m_dir, "data.bin")
        IO.File.WriteAllText(file, "The quick brown fox jumps over the lazy dog")

        Assert.Equal("9e107d9d372bb6826bd81d3542a419d6", md5.GenerateHashFromFile(file))
    End Sub

    <Fact>
    Public Sub Rulings_StoredReadBackAndCleared()
        Dim file As String = Path.Combine(m_dir, "rulings.dat")
        Dim card As Guid = Guid.NewGuid()
        Dim rulings As CRulings = CRulingsFile.Open(file, True)
        Assert.True(rulings.Empty)

        rulings.Timestamp = DateTime.Now
        rulings.SetRulings(card, New ArrayList(New String() {"First ruling.", "Second ruling, it's ""quoted""."}))
        rulings.SetRulings(Guid.NewGuid(), New ArrayList(New String() {"Other card."}))
        rulings.Dispose()

        rulings = CRulingsFile.Open(file)
        Assert.False(rulings.Empty)
        Assert.False(rulings.Expired)
        Assert.Equal(New Object() {"First ruling.", "Second ruling, it's ""quoted""."}, rulings(card).ToArray())
        Assert.Equal(New Object() {"First ruling.", "Second ruling, it's ""quoted""."}, rulings.GetRulings(card).ToArray())
        Assert.Empty(rulings(Guid.NewGuid()))

        rulings.Clear()
        Assert.True(rulings.Empty)
        rulings.Dispose()
    End Sub

    <Fact>
    Public Sub Rulings_ExpiredOrTamperedFile_IsPurgedAndRaisesItsEvent()
        Dim card As Guid = Guid.NewGuid()
        Dim rulings As CRulings = CRulingsFile.Open(Path.Combine(m_dir, "rulings.dat"), True)
        Dim expired As Integer = 0, tampered As Integer = 0
        AddHandler rulings.RulingsExpired, Sub() expired += 1
        AddHandler rulings.TimeTampered, Sub() tampered += 1

        rulings.Timestamp = DateTime.Now.AddDays(-6)
        rulings.SetRulings(card, New ArrayList(New String() {"Old ruling."}))
        Assert.Equal(rulings.Timestamp.AddDays(5), rulings.Expires)
        Assert.True(rulings.Expired)
        Assert.Empty(rulings(card))
        Assert.True(rulings.Empty)
        Assert.Equal(1, expired)

        rulings.Timestamp = DateTime.Now.AddHours(7)
        rulings.SetRulings(card, New ArrayList(New String() {"Future ruling."}))
        Assert.False(rulings.Expired)
        Assert.Empty(rulings(card))
        Assert.True(rulings.Empty)
        Assert.Equal(1, tampered)
        rulings.Dispose()
    End Sub
End Class
