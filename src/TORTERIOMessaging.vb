Namespace Global.TORTERIOTools
	Public Class TORTERIOMessaging
		Public Enum MsgTypes
			Unknown
		End Enum
		''' <summary>
		''' Writes one console line, Type: Message (Source), with ': ' and the exception's message
		''' appended only when ex is given; the tests read these lines back.
		''' </summary>
		Public Shared Sub MessageAdd(ByVal Message As String, ByVal Source As String, ByVal ex As Exception, ByVal MsgType As MsgTypes, ByVal Flag As Boolean, ByVal Data As Object)
			Console.WriteLine(MsgType.ToString & ": " & Message & " (" & Source & ")" & If(ex Is Nothing, "", ": " & ex.Message))
		End Sub
	End Class
End Namespace
