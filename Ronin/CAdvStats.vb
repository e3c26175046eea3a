' A control that shows and edits the attack, defense and level filters of a bound Yugioh database.
' Three text boxes hold the stat values, and three combo boxes, each bound to its own copy of an
' operator table, choose how each value is compared. Bind stores the database and copies its
' filter state into the controls through MatchDatabaseState. After that, the Validating and
' SelectedValueChanged handlers write edits back to the filters, but only while m_bound is True.
' ClearAll empties the boxes and resets the filters inside one batch update.
Imports ZalreNo.Application.Controls
Imports ZalreNo.Application.Databases.Yugioh

Public Class CAdvStats
	Implements IDataBound

#Region " Class Members "

	Private Const COLUMN_OP As String = "op"
	Private Const COLUMN_VALUE As String = "value"

	''' <summary>
	''' Database whose filters the handlers write to; Nothing before Bind and after Unbind.
	''' </summary>
	Private m_dbs As ZalreNo.Application.Databases.Yugioh.CDatabase
	''' <summary>
	''' Set only after MatchDatabaseState in Bind, so when Bind follows construction or Unbind, the
	''' SelectedValueChanged events raised while syncing the combo boxes find it False and write
	''' nothing back.
	''' </summary>
	Private m_bound As Boolean = False

	' Access to the binding objects shared between the comboboxes and code
	Private m_dtOpAttack As DataTable
	''' <summary>
	''' Each combo box gets its own table, because combo boxes sharing one DataSource share a
	''' currency manager and would move their selections together.
	''' </summary>
	Private m_dtOpDefense As DataTable
	Private m_dtOpLevel As DataTable

#End Region

#Region " Class Methods "

	Public Sub New()
		MyBase.New()

		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Create the DataTables used for databinding
		m_dtOpAttack = New DataTable()
		m_dtOpAttack.Columns.Add(COLUMN_OP, GetType(System.String))
		' The value column is Int32, so SelectedValue returns, and is matched against, Int32
		' values rather than Operator enum values.
		m_dtOpAttack.Columns.Add(COLUMN_VALUE, GetType(System.Int32))

		' Row order sets the order of the drop-down entries.
		m_dtOpAttack.Rows.Add( New Object() {"<", ZalreNo.Application.Databases.Yugioh.Constants.Operator.LessThan} )
		m_dtOpAttack.Rows.Add( New Object() {"<=", ZalreNo.Application.Databases.Yugioh.Constants.Operator.LessThanOrEquals} )
		m_dtOpAttack.Rows.Add( New Object() {"=", ZalreNo.Application.Databases.Yugioh.Constants.Operator.Equals} )
		m_dtOpAttack.Rows.Add( New Object() {">=", ZalreNo.Application.Databases.Yugioh.Constants.Operator.GreaterThanOrEquals} )
		m_dtOpAttack.Rows.Add( New Object() {">", ZalreNo.Application.Databases.Yugioh.Constants.Operator.GreaterThan} )

		' Copy duplicates both the columns and the five rows.
		m_dtOpDefense = m_dtOpAttack.Copy ()
		m_dtOpLevel = m_dtOpAttack.Copy()
	End Sub

	''' <summary>
	''' Catalog is attempting to bind to a database.
	''' </summary>
	''' <remarks>
	''' Event handlers have been created for all the controls.
	''' Catalog might bind() to a database and then unbind and rebind to another
	''' database.
	''' </remarks>
	Public Sub Bind(ByVal dbs As ZalreNo.Application.Databases.Yugioh.CDatabase) Implements IDataBound.Bind
		m_dbs = dbs

		' Match our control state to the database's state
		MatchDatabaseState()

		m_bound = True
	End Sub

	Public ReadOnly Property CanUnbind() As Boolean Implements IDataBound.CanUnbind
		Get
			Return True
		End Get
	End Property

	''' <summary>
	''' Catalog is no longer bound (or trying to bind) to this database.
	''' </summary>
	Public Sub Unbind() Implements IDataBound.Unbind
		m_bound = False
		m_dbs = Nothing
	End Sub

	''' <summary>
	''' Catalog's filters were reset.
	''' </summary>
	Public Sub ClearAll()
		' With all three boxes already empty, no batch update is started and the filters are left
		' as they are.
		If ( Me.m_level.Text.Length = 0 AndAlso _
			Me.m_attack.Text.Length = 0 AndAlso _
			Me.m_defense.Text.Length = 0 ) Then
			Return
		End If

		' The three filter resets below are wrapped in one batch update on the application views.
		If Me.m_bound Then
			Me.m_dbs.ApplicationViews.BeginBatchUpdate()
		End If

		' Setting Text does not raise Validating, so the filters are reset explicitly below.
		Me.m_level.Text = ""
		Me.m_attack.Text = ""
		Me.m_defense.Text = ""

		If Me.m_bound Then
			Me.m_dbs.Filters.MonsterCards.Stats.Attack = Constants.AnyAtkDef
			Me.m_dbs.Filters.MonsterCards.Stats.Defense = Constants.AnyAtkDef
			Me.m_dbs.Filters.MonsterCards.Stats.Level = Constants.AnyLevel

			Me.m_dbs.ApplicationViews.EndBatchUpdate(True)
		End If
	End Sub

	Private Sub OnAttackOpChanged(ByVal sender As Object, ByVal args As EventArgs) Handles m_opAttack.SelectedValueChanged
		If Me.m_bound Then

			' SelectedValue is the Int32 from the value column, cast back to the Operator enum.
			Me.m_dbs.Filters.MonsterCards.Stats.AttackOperator = CType(Me.m_opAttack.SelectedValue, ZalreNo.Application.Databases.Yugioh.Constants.Operator)
		End If
	End Sub

	''' <summary>
	''' Empty text, "?" and whole numbers from 0 to 9000 are kept; anything else is cleared and then
	''' treated as empty, so "abc" or "9500" sets Attack to AnyAtkDef.
	''' </summary>
	Private Sub OnAttackValidate(ByVal sender As Object, ByVal args As System.ComponentModel.CancelEventArgs) Handles m_attack.Validating
		' Check for invalid input
		If Me.m_attack.Text.Length <> 0 AndAlso _
			Me.m_attack.Text <> "?" AndAlso _
			Not IsValidNumericString(Me.m_attack.Text, 0, 9000) Then
			Me.m_attack.Text = ""
		End If

		' Validation still runs while unbound, so the box never keeps an out-of-range value.
		If Not Me.m_bound Then
			Return
		End If

		Dim statFilters As CMonsterStatFilters = Me.m_dbs.Filters.MonsterCards.Stats
		If Me.m_attack.Text.Length = 0 Then
			statFilters.Attack = Constants.AnyAtkDef
		ElseIf Me.m_attack.Text = "?" Then
			' "?" selects monsters whose attack is marked unknown.
			statFilters.Attack = Constants.UnknownAtkDef
		Else
			statFilters.Attack = CInt(Me.m_attack.Text)
		End If
  End Sub

	Private Sub OnDefenseOpChanged(ByVal sender As Object, ByVal args As EventArgs) Handles m_opDefense.SelectedValueChanged
		If Me.m_bound Then

			Me.m_dbs.Filters.MonsterCards.Stats.DefenseOperator = CType(Me.m_opDefense.SelectedValue, ZalreNo.Application.Databases.Yugioh.Constants.Operator)
		End If
	End Sub

	''' <summary>
	''' Same rules as attack: empty, "?" or 0 to 9000.
	''' </summary>
	Private Sub OnDefenseValidate(ByVal sender As Object, ByVal args As System.ComponentModel.CancelEventArgs) Handles m_defense.Validating
		' Check for invalid input
		If Me.m_defense.Text.Length <> 0 AndAlso _
			Me.m_defense.Text <> "?" AndAlso _
			Not IsValidNumericString(Me.m_defense.Text, 0, 9000) Then
			Me.m_defense.Text = ""
		End If

		If Not Me.m_bound Then
			Return
		End If

		Dim statFilters As CMonsterStatFilters = Me.m_dbs.Filters.MonsterCards.Stats
		If Me.m_defense.Text.Length = 0 Then
			statFilters.Defense = Constants.AnyAtkDef
		ElseIf Me.m_defense.Text = "?" Then
			statFilters.Defense = Constants.UnknownAtkDef
		Else
			statFilters.Defense = CInt(Me.m_defense.Text)
		End If
	End Sub

	Private Sub OnLevelOpChanged(ByVal sender As Object, ByVal args As EventArgs) Handles m_opLevel.SelectedValueChanged
		If Me.m_bound Then

			Me.m_dbs.Filters.MonsterCards.Stats.LevelOperator = CType(Me.m_opLevel.SelectedValue, ZalreNo.Application.Databases.Yugioh.Constants.Operator)
		End If
	End Sub

	''' <summary>
	''' Level accepts only 1 to 12 and has no "?" form; for example, "0" or "13" is cleared and
	''' becomes AnyLevel.
	''' </summary>
	Private Sub OnLevelValidate(ByVal sender As Object, ByVal args As System.ComponentModel.CancelEventArgs) Handles m_level.Validating
		' Check for invalid input
		If Me.m_level.Text.Length <> 0 AndAlso _
			Not IsValidNumericString(Me.m_level.Text, 1, 12) Then
			Me.m_level.Text = ""
		End If

		If Not Me.m_bound Then
			Return
		End If

		Dim statFilters As CMonsterStatFilters = Me.m_dbs.Filters.MonsterCards.Stats
		If Me.m_level.Text.Length = 0 Then
			statFilters.Level = Constants.AnyLevel
		Else
			statFilters.Level = CInt(Me.m_level.Text)
		End If
	End Sub

	Private Sub OnLoadControl(ByVal sender As Object, ByVal args As EventArgs) Handles MyBase.Load
		BindComboBoxes()
	End Sub

	''' <summary>
	''' Each combo box shows the op column, yields the value column, and starts on the "=" row.
	''' </summary>
	Private Sub BindComboBoxes()
		With Me.m_opLevel
			.DataSource = Me.m_dtOpLevel
			.DisplayMember = COLUMN_OP
			.ValueMember = COLUMN_VALUE

			.SelectedValue = ZalreNo.Application.Databases.Yugioh.Constants.Operator.Equals
		End With

		With Me.m_opAttack
			.DataSource = Me.m_dtOpAttack
			.DisplayMember = COLUMN_OP
			.ValueMember = COLUMN_VALUE

			.SelectedValue = ZalreNo.Application.Databases.Yugioh.Constants.Operator.Equals
		End With

		With Me.m_opDefense
			.DataSource = Me.m_dtOpDefense
			.DisplayMember = COLUMN_OP
			.ValueMember = COLUMN_VALUE

			.SelectedValue = ZalreNo.Application.Databases.Yugioh.Constants.Operator.Equals
		End With
	End Sub

	''' <summary>
	''' Any failed conversion, such as non-numeric text or an overflow, is caught and gives False.
	''' Bounds are inclusive: with 0 to 9000, "9000" passes and "9001" fails.
	''' </summary>
	Private Shared Function IsValidNumericString(ByVal str As String, ByVal min As Integer, ByVal max As Integer) As Boolean
		Try
			Dim stat As Integer = CInt(str)
			If stat >= min AndAlso stat <= max Then
				Return True
			Else
				Return False
			End If
		Catch
			Return False
		End Try
	End Function

	''' <summary>
	''' Set the catalog's state to match the filters.
	''' </summary>
	Private Sub MatchDatabaseState()
		' Filter attributes. The value column holds Int32, and Mono matches SelectedValue by Equals, so
		' the operators are given as Int32; an enum matches no row and leaves a wrong or empty box.
		Me.m_opLevel.SelectedValue = CInt(Me.m_dbs.Filters.MonsterCards.Stats.LevelOperator)
		' Same Int32 conversion as the level operator above.
		Me.m_opAttack.SelectedValue = CInt(Me.m_dbs.Filters.MonsterCards.Stats.AttackOperator)
		Me.m_opDefense.SelectedValue = CInt(Me.m_dbs.Filters.MonsterCards.Stats.DefenseOperator)

		' AnyLevel is shown as an empty box, which matches how OnLevelValidate reads an empty box
		' back.
		Dim stat As Integer = Me.m_dbs.Filters.MonsterCards.Stats.Level
		If stat <> Constants.AnyLevel Then
			Me.m_level.Text = CStr(stat)
		Else
			Me.m_level.Text = ""
		End If

		stat = Me.m_dbs.Filters.MonsterCards.Stats.Attack
		' This is the inverse of OnAttackValidate: AnyAtkDef becomes an empty box, UnknownAtkDef
		' becomes "?", and any other value is shown as its number, so the text round-trips through
		' validation.
		If stat = Constants.AnyAtkDef Then
			Me.m_attack.Text = ""
		ElseIf stat = Constants.UnknownAtkDef Then
			Me.m_attack.Text = "?"
		Else
			Me.m_attack.Text = CStr(stat)
		End If

		stat = Me.m_dbs.Filters.MonsterCards.Stats.Defense
		' The same mapping is applied for defense.
		If stat = Constants.AnyAtkDef Then
			Me.m_defense.Text = ""
		ElseIf stat = Constants.UnknownAtkDef Then
			Me.m_defense.Text = "?"
		Else
			Me.m_defense.Text = CStr(stat)
		End If
	End Sub

#End Region

End Class
