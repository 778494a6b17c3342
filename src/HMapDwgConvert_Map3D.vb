''' <summary>
''' Wraps AutoCAD Map 3D project access and the attaching of object-data records to drawing
''' entities. Callers fetch the active project with getActiveProject, pass it to
''' convertItem_SetObjectData for each entity inside an open transaction, and hand it to
''' releaseActiveProject when done. Table names that raised Map error code 3 are kept in the shared
''' failed-name collection, so later calls for that table return False without touching the project.
''' Errors are logged through the messaging tool and reported as a False result rather than thrown.
''' </summary>
Public Class HMapDwgConvert_Map3D
	''' <summary>
	''' liste aller Tabellennamen die während der Konvertierung nicht aufgelöst werden konnten (wird zum loggen als Fehlermedldung verwendet)
	''' </summary>
	Friend Shared ODTableNamesFailed As Microsoft.VisualBasic.Collection = Nothing
#Region "Handling Projects"
	''' <summary>
	''' Returns Nothing instead of throwing when the Map application or its active project can't be
	''' reached, so callers must check for Nothing before use.
	''' </summary>
	Public Shared Function getActiveProject() As Object
		Dim ret As Object = Nothing
		Try
			ret = Autodesk.Gis.Map.HostMapApplicationServices.Application.ActiveProject
		Catch ex As Exception
			ret = Nothing
		End Try
		Return ret
	End Function
	''' <summary>
	''' Nothing counts as success and returns True; only a failing cast or Dispose gives False. The
	''' ByRef argument is not set to Nothing afterwards.
	''' </summary>
	Public Shared Function releaseActiveProject(ByRef MapProj As Object) As Boolean
		Dim ret As Boolean = True
		Try
			If MapProj IsNot Nothing Then
				CType(MapProj, Autodesk.Gis.Map.Project.ProjectModel).Dispose()
			End If
		Catch ex As Exception
			ret = False
		End Try
		Return ret
	End Function
#End Region
	''' <summary>
	''' Returns True once the record is added, even if some field values were skipped or failed to
	''' assign; False when the table is missing, earlier marked as failed, or the lookup or add
	''' threw.
	''' </summary>
	Public Shared Function convertItem_SetObjectData(ByRef MapProj As Object, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef ObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal OdTableName As String, ByVal Values As Dictionary(Of String, String)) As Boolean
		Dim ret As Boolean = False

		' Created once, shared across all calls and never cleared; names are stored in upper case,
		' so the skip check ignores case.
		If ODTableNamesFailed Is Nothing Then ODTableNamesFailed = New Microsoft.VisualBasic.Collection()

		'wenn die Tabelle schon mal fehlerte ingnorieren
		If ODTableNamesFailed.Contains(OdTableName.ToUpper) Then
		Else
			Try
				Dim gisProj As Autodesk.Gis.Map.Project.ProjectModel = CType(MapProj, Autodesk.Gis.Map.Project.ProjectModel)

				Using gisTable As Autodesk.Gis.Map.ObjectData.Table = gisProj.ODTables(OdTableName)
					If gisTable IsNot Nothing Then
						Using gisRecord As Autodesk.Gis.Map.ObjectData.Record = Autodesk.Gis.Map.ObjectData.Record.Create()
							' InitRecord shapes the empty record to the table's columns, so
							' indexes from GetColumnIndex line up with the record's items.
							gisTable.InitRecord(gisRecord)
							For Each nameValue As KeyValuePair(Of String, String) In Values
								Try
									Dim FieldName As String = nameValue.Key
									' A field name not in the table's definitions gives a negative
									' index; that field is logged and skipped while the rest of
									' the record is still built.
									Dim datcolIdx As Integer = gisTable.FieldDefinitions.GetColumnIndex(FieldName)
									If datcolIdx >= 0 Then
										gisRecord.Item(datcolIdx).Assign(nameValue.Value)
									Else
										TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler in der Objektdaten-Übertragung (Handle: '&h" & Hex(ObjID.Handle.Value) & "'), angegebenes Tabellen-Field '" & FieldName & "' existiert nicht!", "TORTERIO.HMap.HMapDwgConvert_Map3D.convertItem_SetObjectData", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Unknown, False, Nothing)
									End If
								Catch ex As Exception
									' A failing field assignment is logged, and the remaining
									' fields and the record itself are still written.
									TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler in der Objektdaten-Übertragung (Handle: '&h" & Hex(ObjID.Handle.Value) & "'), Tabellen-Field '" & nameValue.Key & "'", "TORTERIO.HMap.HMapDwgConvert_Map3D.convertItem_SetObjectData", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Unknown, False, Nothing)
								End Try
							Next
							' The entity is opened for write within the caller's transaction, so
							' the record only persists if that transaction is committed.
							gisTable.AddRecord(gisRecord, TORTERIOAcadConn.TORTERIOAcTools.getObjectByObjectID(TrAct, ObjID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite))
						End Using
						ret = True

					Else    'gisTable Is Nothing
						TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler in der Objektdaten-Übertragung (Handle: '&h" & Hex(ObjID.Handle.Value) & "'), angegebene Tabelle '" & OdTableName & "' existiert nicht!", "TORTERIO.HMap.HMapDwgConvert_Map3D.convertItem_SetObjectData", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Unknown, False, Nothing)
						ret = False
					End If
				End Using
			Catch ex As Exception
				Dim exMap As Autodesk.Gis.Map.MapException = TryCast(ex, Autodesk.Gis.Map.MapException)
				' Only error code 3 marks the table name as failed; any other exception is logged
				' with the handle, and the same table is tried again on the next call.
				If exMap IsNot Nothing AndAlso exMap.ErrorCode = 3 Then
					' The name can't already be present here because of the Contains check before
					' the Try, so Add does not meet a duplicate key.
					ODTableNamesFailed.Add(OdTableName.ToUpper, OdTableName.ToUpper)
					TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler in der Objektdaten-Übertragung (Tabelle '" & OdTableName & "' scheint in Zielzeichnung nicht auf)", "TORTERIO.HMap.HMapDwgConvert_Map3D.convertItem_SetObjectData", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Unknown, False, Nothing)
				Else
					TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler in der Objektdaten-Übertragung (Handle: '&h" & Hex(ObjID.Handle.Value) & "')", "TORTERIO.HMap.HMapDwgConvert_Map3D.convertItem_SetObjectData", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Unknown, False, Nothing)
				End If
			End Try
		End If
		Return ret
	End Function


End Class
