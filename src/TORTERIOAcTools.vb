Namespace Global.TORTERIOAcadConn
	Public Class TORTERIOAcTools
		''' <summary>
		''' Passes straight to Transaction.GetObject, so an id the transaction cannot resolve throws
		''' from there; neither ByRef argument is reassigned.
		''' </summary>
		Public Shared Function getObjectByObjectID(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef ObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal Mode As Autodesk.AutoCAD.DatabaseServices.OpenMode) As Autodesk.AutoCAD.DatabaseServices.DBObject
			Return TrAct.GetObject(ObjID, Mode)
		End Function
	End Class
End Namespace
