' Stand-in for AutoCAD Map 3D, missing here: a plain in-memory drawing.
Namespace Global.Autodesk
	Namespace AutoCAD.DatabaseServices
		Public Enum OpenMode
			ForRead
			ForWrite
		End Enum
		Public Structure Handle
			Public Value As Long
		End Structure
		Public Structure ObjectId
			Public Handle As Handle
		End Structure
		Public Class DBObject
			Public ObjectId As ObjectId
		End Class
		Public Class Transaction
			Private Objects As New Dictionary(Of Long, DBObject)
			Public Function Add(obj As DBObject) As ObjectId
				obj.ObjectId.Handle.Value = Objects.Count + 1
				Objects.Add(obj.ObjectId.Handle.Value, obj)
				Return obj.ObjectId
			End Function
			''' <summary>
			''' Mode is ignored in this stub, and the same object comes back for read or write,
			''' whereas AutoCAD opens the object in the requested mode.
			''' </summary>
			Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
				Return Objects(id.Handle.Value)
			End Function
		End Class
	End Namespace
	Namespace Gis.Map
		Public Class HostMapApplicationServices
			Public Shared Application As New HostMapApplicationServices
			Public ActiveProject As Project.ProjectModel
		End Class
		Public Class MapException
			Inherits Exception
			Public ErrorCode As Integer
			Public Sub New(code As Integer)
				ErrorCode = code
			End Sub
		End Class
		Namespace Project
			Public Class ProjectModel
				Implements IDisposable
				Public Tables As New Dictionary(Of String, ObjectData.Table)(StringComparer.OrdinalIgnoreCase)
				Public Disposed As Boolean
				Public ReadOnly Property ODTables(name As String) As ObjectData.Table
					Get
						If Not Tables.ContainsKey(name) Then Throw New MapException(3)
						Return Tables(name)
					End Get
				End Property
				Public Sub Dispose() Implements IDisposable.Dispose
					Disposed = True
				End Sub
			End Class
		End Namespace
		Namespace ObjectData
			Public Class FieldDefinitions
				Inherits List(Of (Name As String, Type As Type))
				Public Function GetColumnIndex(name As String) As Integer
					Return FindIndex(Function(f) f.Name = name)
				End Function
			End Class
			Public Class MapValue
				Public Type As Type
				Public Value As Object
				Public Sub Assign(text As String)
					Value = Convert.ChangeType(text, Type)
				End Sub
			End Class
			Public Class Record
				Inherits List(Of MapValue)
				Implements IDisposable
				Public Shared Function Create() As Record
					Return New Record
				End Function
				Public Sub Dispose() Implements IDisposable.Dispose
				End Sub
			End Class
			Public Class Table
				Implements IDisposable
				Public FieldDefinitions As New FieldDefinitions
				Public Records As New List(Of (Obj As AutoCAD.DatabaseServices.DBObject, Record As Record))
				Public Sub InitRecord(r As Record)
					r.Clear()
					For Each f In FieldDefinitions
						r.Add(New MapValue With {.Type = f.Type})
					Next
				End Sub
				Public Sub AddRecord(r As Record, obj As AutoCAD.DatabaseServices.DBObject)
					Records.Add((obj, r))
				End Sub
				Public Sub Dispose() Implements IDisposable.Dispose
				End Sub
			End Class
		End Namespace
	End Namespace
End Namespace
