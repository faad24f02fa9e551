''' <summary>
''' What the forms hand to Me.Invoke: a sub of one Object, run on the form's thread.
''' </summary>
Public Delegate Sub FunctionCall(ByVal value As Object)
