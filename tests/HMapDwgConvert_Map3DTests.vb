' One class: the failed-table list and the console are shared.
Public Class HMapDwgConvert_Map3DTests
	''' <summary>
	''' The constructor points Console at this writer, so every message the code under test logs
	''' lands here and Messages reads it back.
	''' </summary>
	Private ReadOnly Log As New IO.StringWriter
	Private ReadOnly Table As New ObjectData.Table
	Private ReadOnly MapProj As New Project.ProjectModel
	Private ReadOnly TrAct As New Transaction

	Public Sub New()
		Console.SetOut(Log)
		Table.FieldDefinitions.Add(("ID", GetType(Integer)))
		Table.FieldDefinitions.Add(("NAME", GetType(String)))
		MapProj.Tables.Add("LEITUNG", Table)
	End Sub

	''' <summary>
	''' Consecutive arguments are paired, so "ID", "7", "NAME", "Ring" becomes ID→7 and NAME→Ring;
	''' an odd count throws on the missing value.
	''' </summary>
	Private Function SetData(ObjID As ObjectId, OdTableName As String, ParamArray nameValues As String()) As Boolean
		Dim Values As New Dictionary(Of String, String)
		For i = 0 To nameValues.Length - 1 Step 2
			Values.Add(nameValues(i), nameValues(i + 1))
		Next
		Return HMapDwgConvert_Map3D.convertItem_SetObjectData(MapProj, TrAct, ObjID, OdTableName, Values)
	End Function

	Private Function Messages() As String()
		' Splitting on line feed and dropping empty pieces gives one entry per logged line, which
		' the tests check with Contains.
		Return Log.ToString().Split(vbLf, StringSplitOptions.RemoveEmptyEntries)
	End Function

	<Fact>
	Public Sub getActiveProject_ReturnsTheActiveProject()
		HostMapApplicationServices.Application.ActiveProject = MapProj
		Assert.Same(MapProj, HMapDwgConvert_Map3D.getActiveProject())
	End Sub

	<Fact>
	Public Sub convertItem_SetObjectData_WritesTheRecordOntoTheObject()
		Dim obj As New DBObject
		Assert.True(SetData(TrAct.Add(obj), "LEITUNG", "ID", "7", "NAME", "Ring"))
		Assert.Same(obj, Table.Records.Single().Obj)
		Assert.Equal({7, "Ring"}, Table.Records.Single().Record.Select(Function(v) v.Value))
		Assert.Empty(Messages())
	End Sub

	<Fact>
	Public Sub convertItem_SetObjectData_LogsUnknownFieldsAndBadValues()
		Assert.True(SetData(TrAct.Add(New DBObject), "LEITUNG", "FOO", "1", "ID", "x", "NAME", "Ring"))
		' "x" cannot become an Integer, so ID keeps Nothing, the value a fresh MapValue holds,
		' while NAME is still written and FOO, having no column, only logs.
		Assert.Equal({Nothing, "Ring"}, Table.Records.Single().Record.Select(Function(v) v.Value))
		Assert.Collection(Messages(), Sub(m) Assert.Contains("'FOO' existiert nicht", m), Sub(m) Assert.Contains("Field 'ID'", m))
	End Sub

	<Fact>
	Public Sub convertItem_SetObjectData_SkipsATableTheDrawingLacksAfterItsFirstFailure()
		Dim ObjID = TrAct.Add(New DBObject)
		Assert.False(SetData(ObjID, "KABEL", "ID", "7"))
		' The repeated call, here in lower case, must still return False yet log nothing new,
		' since Single fails on a second message.
		Assert.False(SetData(ObjID, "kabel", "ID", "7"))
		Assert.Contains("'KABEL' scheint", Assert.Single(Messages()))
	End Sub

	<Fact>
	Public Sub convertItem_SetObjectData_LogsAnObjectThatCannotBeOpenedOnEachCall()
		' A new ObjectId has handle 0, which Transaction.Add never hands out because it starts at
		' 1, so opening fails and each call logs handle &h0.
		Assert.False(SetData(New ObjectId, "LEITUNG", "ID", "7"))
		Assert.False(SetData(New ObjectId, "LEITUNG", "ID", "7"))
		Assert.Equal(2, Messages().Count(Function(m) m.Contains("Handle: '&h0'")))
		Assert.Empty(Table.Records)
	End Sub

	<Fact>
	Public Sub releaseActiveProject_DisposesTheProjectAndFailsForANonProject()
		Assert.True(HMapDwgConvert_Map3D.releaseActiveProject(MapProj))
		Assert.True(MapProj.Disposed)
		' Nothing counts as success, while an object that is not a project, such as a string,
		' makes the call return False.
		Assert.True(HMapDwgConvert_Map3D.releaseActiveProject(Nothing))
		Assert.False(HMapDwgConvert_Map3D.releaseActiveProject("x"))
	End Sub
End Class
