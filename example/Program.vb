''' <summary>
''' Builds a one-table in-memory drawing, makes it the active project before getActiveProject reads
''' it, then writes object data onto two new objects and prints each call's result. The first
''' argument names the object data table; every later argument is a name=value pair. Afterwards each
''' stored record and the result of releasing the project are printed.
''' </summary>
Module Program
	Sub Main(args As String())
		Dim Table As New Autodesk.Gis.Map.ObjectData.Table
		Table.FieldDefinitions.Add(("ID", GetType(Integer)))
		Table.FieldDefinitions.Add(("NAME", GetType(String)))
		Dim Drawing As New Autodesk.Gis.Map.Project.ProjectModel
		Drawing.Tables.Add("LEITUNG", Table)
		Autodesk.Gis.Map.HostMapApplicationServices.Application.ActiveProject = Drawing

		Dim Values As New Dictionary(Of String, String)
		For Each nameValue In args.Skip(1)
			Dim pair = nameValue.Split("="c)
			' An argument such as ID=7 gives key ID and value 7; a repeated name makes
			' Dictionary.Add throw.
			Values.Add(pair(0), pair(1))
		Next
		Dim MapProj As Object = TORTERIO.HMap.HMapDwgConvert_Map3D.getActiveProject()
		Dim TrAct As New Autodesk.AutoCAD.DatabaseServices.Transaction
		For i = 1 To 2
			Console.WriteLine(TORTERIO.HMap.HMapDwgConvert_Map3D.convertItem_SetObjectData(MapProj, TrAct, TrAct.Add(New Autodesk.AutoCAD.DatabaseServices.DBObject), args(0), Values))
		Next
		For Each r In Table.Records
			' Field i of a record lines up with FieldDefinitions(i); with ID=7 and NAME=Ring the
			' first object, handle 1, prints as &h1: ID=7, NAME=Ring.
			Console.WriteLine("&h" & Hex(r.Obj.ObjectId.Handle.Value) & ": " & String.Join(", ", Table.FieldDefinitions.Select(Function(f, i) f.Name & "=" & r.Record(i).Value)))
		Next
		Console.WriteLine(TORTERIO.HMap.HMapDwgConvert_Map3D.releaseActiveProject(MapProj))
	End Sub
End Module
