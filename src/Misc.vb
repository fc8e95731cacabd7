''' <summary>
''' Counts the set bits of a BitArray by visiting each bit and tallying the true ones.
''' </summary>
Module Misc


	''' <summary>Считает количество установленных битов.</summary>
	Public Function NumBitsSet(ByVal ba As System.Collections.BitArray) As Integer
		Dim bit As Boolean, num As Integer = 0

		For Each bit In ba
			If bit Then num += 1
		Next

		Return num
	End Function


End Module
