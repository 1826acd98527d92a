''' <summary>
''' Groups one SPICE element's text fields, with its node names in an array.
''' </summary>
Structure spiceElement
	Public refDes As String
	Public nodes() As String
	Public models As String
	Public subcircuit As String
	Public value As String
	Public addparams As String
End Structure
