' Pairs a loaded DataSet with a table definition. Columns come from the definition's fields, and
' Rows from the DataSet table whose name matches the definition's DatabaseName.
Imports System.Data

Public Class DisplayTable
	Public DataSet As DataSet
	Public Table As AlveZa.FenbeTro.Table

	Public Sub New(ds As DataSet, tbl As AlveZa.FenbeTro.Table)
		Me.DataSet = ds
		Me.Table = tbl
	End Sub

	Public ReadOnly Property Columns As AlveZa.FenbeTro.FieldCollection
		Get
			Return Table.Fields
		End Get
	End Property

	Public ReadOnly Property Rows As DataRowCollection
		Get
			Return DataSet.Tables(Table.DatabaseName).Rows
		End Get
	End Property
End Class
