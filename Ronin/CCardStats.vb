' Builds one-line text summaries of a card's stats from a Yugioh card database. A card is found by
' its id in the Card table, and its type column selects the monster, spell or trap generator. Each
' generator reads the first child row through that type's relation and turns its flags and numbers
' into text. Monsters have a full form and a mini form, while spells and traps give the same text
' in both. An unknown type, a missing card row or a missing child row gives an empty string.
Imports Microsoft.VisualBasic

Imports ZalreNo.Application
Imports ZalreNo.Application.Databases

Public Class CCardStats
    ''' <summary>
    ''' Read from the card row and compared in lower case with the TYPE_ constants, so "Monster" and
    ''' "MONSTER" both match.
    ''' </summary>
    Private Const COLUMN_TYPE As String = "type"

    ''' <summary>
    ''' These must name relations in the card row's DataSet, since GetChildRows looks the relation
    ''' up by name.
    ''' </summary>
    Private Const RELATION_MONSTER_CARD_TO_CARD As String = "monster_card_to_card"
    Private Const RELATION_SPELL_CARD_TO_CARD As String = "spell_card_to_card"
    Private Const RELATION_TRAP_CARD_TO_CARD As String = "trap_card_to_card"

    Private Const TYPE_MONSTER As String = "monster"
    Private Const TYPE_SPELL As String = "spell"
    Private Const TYPE_TRAP As String = "trap"

    Public Shared Function GetStatLine(ByVal cardid As System.Guid, ByVal db As Databases.Yugioh.CDatabase) As String
        ' Format "D" gives the hyphenated form without braces. If several rows match, only the
        ' first is used.
        Dim filter As String = "cardid = '" & cardid.ToString("D") & "'"
        Dim cards() As DataRow = db.Tables.Card.Select(filter)

        ' No matching card gives an empty string, not an error.
        If cards.Length > 0 Then
            Return GetStatLine(cards(0))
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Same lookup as GetStatLine, but it hands the row to the short form.
    ''' </summary>
    Public Shared Function GetMiniStatLine( ByVal cardid As System.Guid, ByVal db As Databases.Yugioh.CDatabase ) As String
        Dim filter As String = "cardid = '" & cardid.ToString("D") & "'"
        Dim cards() As DataRow = db.Tables.Card.Select(filter)

        If cards.Length > 0 Then
            Return GetMiniStatLine(cards(0))
        End If

        Return String.Empty
    End Function

    Public Shared Function GetMiniStatLine( ByVal row As DataRow ) As String
        ' Only the monster branch differs from GetStatLine. Spell and trap text is the same in
        ' both forms.
        Select Case CStr(row.Item(COLUMN_TYPE)).ToLower()
            Case TYPE_MONSTER
                Return GenerateMiniMonsterStatsLine(row)
            Case TYPE_SPELL
                Return GenerateSpellStatsLine(row)
            Case TYPE_TRAP
                Return GenerateTrapStatsLine(row)
        End Select

        Return String.Empty
    End Function

    Public Shared Function GetStatLine(ByVal row As DataRow) As String
        Select Case CStr(row.Item(COLUMN_TYPE)).ToLower
            Case TYPE_MONSTER
                Return GenerateMonsterStatsLine(row)
            Case TYPE_SPELL
                Return GenerateSpellStatsLine(row)
            Case TYPE_TRAP
                Return GenerateTrapStatsLine(row)
        End Select

        Return String.Empty
    End Function

    ''' <summary>
    ''' Short monster text such as "Fusion (7/2500/2000)": kind, then level, attack and defense
    ''' separated by slashes.
    ''' </summary>
    Private Shared Function GenerateMiniMonsterStatsLine( ByVal row As DataRow ) As String
        Dim childs() As DataRow = row.GetChildRows(RELATION_MONSTER_CARD_TO_CARD)
        Dim line As String

        If Not IsNothing(childs) AndAlso childs.Length > 0 Then
            ' Flags are checked in a fixed order and the first true one wins, so a row with both
            ' isFusion and isToon reads "Fusion". If no flag is set, the kind is "Effect".
            If CBool(childs(0).Item("isNormal")) = True Then
                line = "Normal"
            ElseIf CBool(childs(0).Item("isFusion")) = True Then
                line = "Fusion"
            ElseIf CBool(childs(0).Item("isRitual")) = True Then
                line = "Ritual"
            ElseIf CBool(childs(0).Item("isSpirit")) = True Then
                line = "Spirit"
            ElseIf CBool(childs(0).Item("isToon")) = True Then
                line = "Toon"
            ElseIf CBool(childs(0).Item("isUnion")) = True Then
                line = "Union"
            Else
                line = "Effect"
            End If

            ' The level is printed as stored, with no singular or plural handling as in the full
            ' form.
            line = line & " (" & CStr(childs(0).Item("level")) & "/"

            ' A negative attack or defense is printed as "?". Zero still prints as 0.
            If CInt(childs(0).Item("attack")) >= 0 Then
                line = line & CStr(childs(0).Item("attack")) & "/"
            Else
                line = line & "?/"
            End If

            If CInt(childs(0).Item("defense")) >= 0 Then
                line = line & CStr(childs(0).Item("defense")) & ")"
            Else
                line = line & "?)"
            End If

            Return line
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Full monster text: kind, then the child row's type, attribute, stars, ATK and DEF, each
    ''' separated by " / ".
    ''' </summary>
    Private Shared Function GenerateMonsterStatsLine(ByVal row As DataRow) As String
        Dim childs() As DataRow = row.GetChildRows(RELATION_MONSTER_CARD_TO_CARD)
        Dim line As String

        If Not IsNothing(childs) AndAlso childs.Length > 0 Then

            If CBool(childs(0).Item("isNormal")) = True Then
                line = "Normal Monster"
            ElseIf CBool(childs(0).Item("isFusion")) = True Then
                line = "Fusion Monster"
            ElseIf CBool(childs(0).Item("isRitual")) = True Then
                line = "Ritual Monster"
            ElseIf CBool(childs(0).Item("isSpirit")) = True Then
                line = "Spirit Monster"
            ElseIf CBool(childs(0).Item("isToon")) = True Then
                line = "Toon Monster"
            ElseIf CBool(childs(0).Item("isUnion")) = True Then
                line = "Union Monster"
            Else
                line = "Effect Monster"
            End If

            ' This is the monster child row's own type column, not the card row's
            ' monster/spell/trap value.
            line = line & " (" & CStr(childs(0).Item(COLUMN_TYPE)) & " / "

            ' The attribute is upper-cased, so "light" becomes "LIGHT".
            line = line & CStr(childs(0).Item("attribute")).ToUpper & " / "

            ' Any level of 1 or less, including 0 or a negative value, prints "1 Star". A level of
            ' 4 prints "4 Stars".
            If CInt(childs(0).Item("level")) > 1 Then
                line = line & CStr(childs(0).Item("level")) & " Stars / "
            Else
                line = line & "1 Star / "
            End If

            If CInt(childs(0).Item("attack")) >= 0 Then
                line = line & "ATK " & CStr(childs(0).Item("attack")) & " / "
            Else
                line = line & "ATK ? / "
            End If

            If CInt(childs(0).Item("defense")) >= 0 Then
                line = line & "DEF " & CStr(childs(0).Item("defense")) & ")"
            Else
                line = line & "DEF ?)"
            End If

            Return line
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Spell flags are checked in a fixed order and the first true one names the spell. Unlike
    ''' monsters, there is no fallback, so a child row with no flag set gives an empty string.
    ''' </summary>
    Private Shared Function GenerateSpellStatsLine(ByVal row As DataRow) As String
        Dim childs() As DataRow = row.GetChildRows(RELATION_SPELL_CARD_TO_CARD)
        If Not IsNothing(childs) AndAlso childs.Length > 0 Then
            If CBool(childs(0).Item("isNormal")) = True Then
                Return "Normal Spell"
            ElseIf CBool(childs(0).Item("isContinuous")) = True Then
                Return "Continuous Spell"
            ElseIf CBool(childs(0).Item("isEquip")) = True Then
                Return "Equip Spell"
            ElseIf CBool(childs(0).Item("isField")) = True Then
                Return "Field Spell"
            ElseIf CBool(childs(0).Item("isQuickPlay")) = True Then
                Return "Quick-Play Spell"
            ElseIf CBool(childs(0).Item("isRitual")) = True Then
                Return "Ritual Spell"
            End If
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Trap kinds follow the same first-true-flag rule, and a row with none of the three flags set
    ''' gives an empty string.
    ''' </summary>
    Private Shared Function GenerateTrapStatsLine(ByVal row As DataRow) As String
        Dim childs() As DataRow = row.GetChildRows(RELATION_TRAP_CARD_TO_CARD)
        If Not IsNothing(childs) AndAlso childs.Length > 0 Then
            If CBool(childs(0).Item("isNormal")) = True Then
                Return "Normal Trap"
            ElseIf CBool(childs(0).Item("isContinuous")) = True Then
                Return "Continuous Trap"
            ElseIf CBool(childs(0).Item("isCounter")) = True Then
                Return "Counter Trap"
            End If
        End If
        Return String.Empty
    End Function
End Class
