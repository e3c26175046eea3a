Imports System.ComponentModel
Imports System.IO
Imports Xunit
Imports ZalreNo.Application.Databases.Yugioh

''' <summary>
''' The Card Registry shipped with Ronin, loaded through CDatabase as CMain does.
''' </summary>
Public Class DatabaseTests

    Private ReadOnly m_db As CDatabase = OpenRegistry()

    Private Function Id(ByVal name As String) As Guid
        Return m_db.LookupCardID(name)
    End Function

    <Fact>
    Public Sub Registry_HasTheSchemaAndDocumentsTheCodeReads()
        Dim ds As DataSet = m_db.Tables.Card.DataSet
        For Each spec As String In New String() {
                "CARD cardid:Guid name:String text:String type:String passcode:String",
                "MONSTER_CARD cardid:Guid attribute:String type:String level:Int32 attack:Int32 defense:Int32 isNormal:Boolean isEffect:Boolean isFusion:Boolean isRitual:Boolean isSpirit:Boolean isToon:Boolean isUnion:Boolean",
                "SPELL_CARD cardid:Guid isNormal:Boolean isContinuous:Boolean isEquip:Boolean isField:Boolean isQuickPlay:Boolean isRitual:Boolean",
                "TRAP_CARD cardid:Guid isNormal:Boolean isContinuous:Boolean isCounter:Boolean",
                "PRINT printid:Guid cardid:Guid seriesid:Guid fullNumber:String print:String code:String name:String",
                "SERIES seriesid:Guid code:String description:String",
                "RESTRICTIONLIST reslistid:Guid format:String effective:DateTime",
                "RESTRICTIONLIST_CARDS reslistid:Guid cardid:Guid restriction:Int32"}
            Dim parts As String() = spec.Split(" "c)
            For Each col As String In parts.Skip(1)
                Assert.Equal(col.Split(":"c)(1), ds.Tables(parts(0)).Columns(col.Split(":"c)(0)).DataType.Name)
            Next
        Next
        For Each spec As String In New String() {"print_to_card CARD PRINT", "print_to_series SERIES PRINT",
                "monster_card_to_card CARD MONSTER_CARD", "spell_card_to_card CARD SPELL_CARD", "trap_card_to_card CARD TRAP_CARD",
                "reslist_cards_to_card CARD RESTRICTIONLIST_CARDS", "reslist_cards_to_reslist RESTRICTIONLIST RESTRICTIONLIST_CARDS"}
            Dim parts As String() = spec.Split(" "c)
            Assert.Equal(parts(1), ds.Relations(parts(0)).ParentTable.TableName)
            Assert.Equal(parts(2), ds.Relations(parts(0)).ChildTable.TableName)
        Next

        ' The 004 forms select by a Guid written as text, and walk the relations.
        Dim drake As DataRow = Assert.Single(m_db.Tables.Card.Select("cardid = '" & Id("Copperwing Drake").ToString("D") & "'"))
        Assert.Equal(2, drake.GetChildRows("print_to_card").Length)
        Assert.Equal(-1, CInt(Assert.Single(m_db.Tables.Card.Select("name = 'Riverglass Sentinel'")).GetChildRows("monster_card_to_card")(0)("attack")))
        Assert.Equal(2, m_db.Tables.RestrictionList.Select().Select(Function(r) r("format")).Distinct().Count())
        For Each list As DataRow In m_db.Tables.RestrictionList.Rows
            Dim levels = list.GetChildRows("reslist_cards_to_reslist").Select(Function(r) CInt(r("restriction"))).Distinct().OrderBy(Function(r) r)
            Assert.Equal(New Integer() {0, 1, 2}, levels.ToArray())
        Next
    End Sub

    <Theory>
    <InlineData("cards", 18, 19, "Hidden Snare")>
    <InlineData("name", 1, 2, "Mossback Tortoise")>
    <InlineData("monsterkinds", 18, 18, "Frostlight Wisp")>
    <InlineData("stats", 12, 12, "Riverglass Sentinel")>
    <InlineData("attributes", 11, 11, "Copperwing Drake")>
    <InlineData("types", 12, 12, "Gearlock Sidecar")>
    <InlineData("spells", 20, 21, "Rusted Halberd")>
    <InlineData("traps", 20, 21, "Silent Refusal")>
    <InlineData("series", 21, 8, Nothing)>
    Public Sub EachFilterFamily_NarrowsCardAndPrint(ByVal family As String, ByVal cards As Integer, ByVal prints As Integer, ByVal hidden As String)
        Dim views As CDatabaseApplicationViews = m_db.ApplicationViews
        Assert.Equal(m_db.Tables.Card.Rows.Count, views.Card.Count)
        Assert.Equal(m_db.Tables.Print.Rows.Count, views.Print.Count)

        With m_db.Filters
            Select Case family
                Case "cards" : .Cards.Traps = False
                Case "name" : .Cards.NameContains = "DRAKE"
                Case "monsterkinds" : .MonsterCards.CardTypes.Normal = False
                Case "stats"
                    .MonsterCards.Stats.AttackOperator = Constants.Operator.GreaterThanOrEquals
                    .MonsterCards.Stats.Attack = 2400
                Case "attributes" : .MonsterCards.Attributes.SetRange(New String() {"DARK"})
                Case "types" : .MonsterCards.Types.SetRange(New String() {"Spellcaster"})
                Case "spells" : .SpellCards.Types.Equipment = False
                Case "traps" : .TrapCards.Types.Counter = False
                Case "series" : .SeriesCodes.SetRange(New String() {"glm"})
            End Select
        End With

        Assert.Equal(cards, views.Card.Count)
        Assert.Equal(prints, views.Print.Count)
        If hidden IsNot Nothing Then Assert.False(views.IsCardVisible(Id(hidden)))
        Dim shown As New List(Of DataRow)(views.Card.Cast(Of DataRow)())
        For Each row As DataRow In m_db.Tables.Card.Rows
            Assert.Equal(shown.Contains(row), views.IsCardVisible(CType(row("cardid"), Guid)))
        Next
        Dim last As Guid = Guid.Empty
        For Each print As DataRow In views.Print
            Assert.True(views.IsCardVisible(CType(print("cardid"), Guid)))
            Assert.True(last.CompareTo(print("cardid")) <= 0)
            last = CType(print("cardid"), Guid)
            If family = "series" Then Assert.Equal("GLM", print("code"))
        Next
    End Sub

    <Fact>
    Public Sub Batch_RebuildsOnceAtTheOutermostEnd_WithBothListsCurrent()
        Dim views As CDatabaseApplicationViews = m_db.ApplicationViews
        Dim raised As New List(Of String)
        AddHandler views.ListChanged, Sub(s, e) raised.Add("views")
        AddHandler views.Card.ListChanged, Sub(s, e) raised.Add("card " & views.Card.Count & " print " & views.Print.Count)
        AddHandler views.Print.ListChanged, Sub(s, e) raised.Add("print")

        views.BeginBatchUpdate()
        m_db.Filters.Cards.Traps = False
        views.BeginBatchUpdate()
        m_db.Filters.Cards.Spells = False
        views.EndBatchUpdate(False)
        Assert.Empty(raised)
        Assert.Equal(21, views.Card.Count)
        Assert.True(views.IsCardVisible(Id("Hidden Snare")))
        views.EndBatchUpdate(True)
        Assert.Equal(New String() {"card 12 print 13", "print", "views"}, raised.ToArray())
        Assert.False(views.IsCardVisible(Id("Hidden Snare")))

        ' Outside a batch a filter change rebuilds at once.
        raised.Clear()
        m_db.Filters.Cards.Traps = True
        Assert.Equal(New String() {"card 15 print 16", "print", "views"}, raised.ToArray())
    End Sub

    <Fact>
    Public Sub LookupAndDisplayInfo_KnownAndUnknownCards()
        Assert.Equal(Guid.Empty, m_db.LookupCardID("No Such Card"))
        Assert.Null(m_db.GetCardDisplayInfo(Guid.NewGuid()))

        Dim info As CCardDisplayInfo = m_db.GetCardDisplayInfo(m_db.LookupCardID("copperwing DRAKE"))
        Assert.Equal("Copperwing Drake", info.Name)
        Assert.Equal(CType(m_db.Tables.Card.Select("name = 'Copperwing Drake'")(0)("cardid"), Guid), info.CardID)
        Assert.Equal(Constants.CardColor.Yellow, info.ColorCode)
        For Each pair As String In New String() {"Ashen Lantern Keeper:Orange", "Stormcrown Hydra:Purple",
                "Obsidian Reaper:Blue", "Sudden Gale:Green", "Silent Refusal:Pink"}
            Assert.Equal(pair.Split(":"c)(1), m_db.GetCardDisplayInfo(Id(pair.Split(":"c)(0))).ColorCode.ToString())
        Next
    End Sub

    <Theory>
    <InlineData(Nothing)>
    <InlineData("not a registry, just text")>
    <InlineData("<?xml version=""1.0""?><CardRegistry><CARD><cardid>x</cardid></CARD></CardRegistry>")>
    Public Sub Open_RefusesAMissingOrInvalidFile(ByVal content As String)
        Dim file As String = Path.Combine(Path.GetTempPath(), "ronin-db-" & Guid.NewGuid().ToString("N") & ".edb")
        If content IsNot Nothing Then IO.File.WriteAllText(file, content)
        Try
            Assert.ThrowsAny(Of Exception)(Sub() Call New CDatabase(file).Open(False))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

End Class
