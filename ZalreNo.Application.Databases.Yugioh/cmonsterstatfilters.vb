Imports ZalreNo.Application.Databases

''' -----------------------------------------------------------------------------
''' Class	 : ZalreNo.Application.Databases.Yugioh.CMonsterStatFilters
''' 
''' -----------------------------------------------------------------------------
''' <summary>
'''     Monster card stat filters.
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class CMonsterStatFilters
    Inherits CDbFilterBase

    ''' <summary>
    ''' These column names are written into the clause text unchanged, so they must match the
    ''' table's column names exactly.
    ''' </summary>
    Private Const COLUMN_ATTACK As String = "attack"
    Private Const COLUMN_DEFENSE As String = "defense"
    Private Const COLUMN_LEVEL As String = "level"

    '' The default value for the three comparisons - we use this to determine whether
    '' or not the filter is used - filtering code should keep in mind that filters
    '' based on these values could be used to search for these values
    Private m_attack As Int32 = Constants.AnyAtkDef
    Private m_defense As Int32 = Constants.AnyAtkDef
    Private m_level As Int32 = Constants.AnyLevel

    '' By default, we want to use equals for the operation - this may differ 
    '' depending on what the user wants
    Private m_opAttack As Constants.Operator = Constants.Operator.Equals
    Private m_opDefense As Constants.Operator = Constants.Operator.Equals
    Private m_opLevel As Constants.Operator = Constants.Operator.Equals

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     Get a string that represents a column and a value in the where clause.
    ''' </summary>
    ''' <param name="col">
    '''     The name of the column to compare.
    ''' </param>
    ''' <param name="op">
    '''     The operator type to compare with
    ''' </param>
    ''' <param name="val">
    '''     The value to compare against
    ''' </param>
    ''' <returns>The string snippet to use.</returns>
    ''' <remarks>
    ''' </remarks>
    '''-----------------------------------------------------------------------------
    Private Shared Function MakeColumnFilter(ByVal col As String, _
                                             ByVal op As Constants.Operator, _
                                             ByVal val As Int32) As String

        Dim strRet As String

        ' Each comparison gets its own parentheses. For example, attack with
        ' GreaterThanOrEquals and 1500 gives "(attack >= 1500)".
        strRet = "(" + col + " "

        Select Case op
            Case Constants.Operator.Equals
                strRet += "="
            Case Constants.Operator.GreaterThan
                strRet += ">"
            Case Constants.Operator.GreaterThanOrEquals
                strRet += ">="
            Case Constants.Operator.LessThan
                strRet += "<"
            Case Constants.Operator.LessThanOrEquals
                strRet += "<="
            Case Else
                ' Any operator outside the five handled cases throws here, so no partial
                ' comparison is ever returned.
                Throw New Exception("Unsupported filter operator type")
        End Select

        ' The value is written as a bare number with no quotes, because all three stat columns
        ' are compared as numbers.
        strRet += (" " + CStr(val) + ")")
        Return (strRet)

    End Function

    Public Overrides Function ToString() As String

        Dim strRet As String = String.Empty

        ' 9999 means a stat is not in use, so a search for exactly 9999 cannot be expressed.
        ' With all three unused, this filter adds no condition at all.
        If m_attack = Constants.AnyAtkDef AndAlso m_defense = Constants.AnyAtkDef AndAlso m_level = Constants.AnyLevel Then Return String.Empty

        ' Every stat in use is joined with " and ", so a card must satisfy all of them.
        If m_attack <> Constants.AnyAtkDef Then
            strRet += (MakeColumnFilter(COLUMN_ATTACK, m_opAttack, m_attack) + " and ")
        End If

        If m_defense <> Constants.AnyAtkDef Then
            strRet += (MakeColumnFilter(COLUMN_DEFENSE, m_opDefense, m_defense) + " and ")
        End If

        If m_level <> Constants.AnyLevel Then
            strRet += (MakeColumnFilter(COLUMN_LEVEL, m_opLevel, m_level) + " and ")
        End If

        ' At least one stat is in use here, so strRet ends in " and ". Dropping those five
        ' characters gives, for example, "((attack >= 1500) and (level = 4))".
        Return ("(" + strRet.Substring(0, (strRet.Length - 5)) + ")")

    End Function

    Public Property Attack() As Int32
        Get
            Return Me.m_attack
        End Get
        Set(ByVal Value As Int32)
            '' If the value hasn't changed, we don't need to do anything
            If Value = Me.m_attack Then Exit Property
            ' Setting a stat back to 9999 switches that stat off, and still raises the event.
            Me.m_attack = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property

    Public Property AttackOperator() As Constants.Operator
        Get
            Return m_opAttack
        End Get
        Set(ByVal Value As Constants.Operator)
            ' Changing an operator raises the event even when its stat is unused and the query
            ' text stays the same.
            If Value = m_opAttack Then Exit Property
            m_opAttack = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property

    Public Property Defense() As Int32
        Get
            Return Me.m_defense
        End Get
        Set(ByVal Value As Int32)
            '' If the value hasn't changed, we don't need to do anything
            If Value = Me.m_defense Then Exit Property
            Me.m_defense = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property

    Public Property DefenseOperator() As Constants.Operator
        Get
            Return m_opDefense
        End Get
        Set(ByVal Value As Constants.Operator)
            If Value = m_opDefense Then Exit Property
            m_opDefense = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property

    Public Property Level() As Int32
        Get
            Return Me.m_level
        End Get
        Set(ByVal Value As Int32)
            '' If the value hasn't changed, we don't need to do anything
            If Value = Me.m_level Then Exit Property
            Me.m_level = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property

    Public Property LevelOperator() As Constants.Operator
        Get
            Return m_opLevel
        End Get
        Set(ByVal Value As Constants.Operator)
            If Value = m_opLevel Then Exit Property
            m_opLevel = Value
            Me.RaiseFilterChangedEvent()
        End Set
    End Property

End Class
