''' <summary>Вспомогательная структура для работы с индексами матрицы.</summary>
Structure Coord
	Implements IComparable(Of Coord)

	Public row, column As Integer

	Public Sub New(ByVal r As Integer, ByVal c As Integer)
		row = r : column = c
	End Sub


	''' <summary>Сравнивает две точки. Точка меньше, если имеет меньшую строку, 
	''' или если строки равны, и она имеет меньший столбец. Равные ячейки 
	''' сравниваются как равные.</summary>
	Public Function CompareTo(ByVal other As Coord) As Integer _
	   Implements System.IComparable(Of Coord).CompareTo

		' Row-major order: (1,5) is less than (2,0). ProposeBaseChange uses it to break ties
		' between equal quantities.
		If Me.row < other.row Then
			Return -1
		ElseIf Me.row = other.row Then
			Return Me.column.CompareTo(other.column)
		Else
			Return 1
		End If
	End Function
End Structure

''' <summary>Объект этого класса передается вместе с событием Changed объекта
''' TPMatrix и служит для передачи сведений о том, какая ячейка была изменена.
''' </summary>
Class WhereEventArgs
	Inherits EventArgs

	''' <summary>
	''' -1 marks no single row or column: (-1,-1) is the whole matrix, (i,-1) is store i's capacity,
	''' and (-1,j) is shop j's capacity.
	''' </summary>
	Private r, c As Integer

	Public Sub New(ByVal row As Integer, ByVal column As Integer)
		Me.r = row : Me.c = column
	End Sub

	''' <summary>Номер строки, на на которой произошло изменение. Если изменения
	''' на 0 или больше стролк нет, то возвращает -1.</summary>
	Public ReadOnly Property Row() As Integer
		Get
			Return r
		End Get
	End Property

	''' <summary>Номер столбца, на на которой произошло изменение. Если изменения
	''' на 0 или больше столбцев нет, то возвращает -1.</summary>
	Public ReadOnly Property Column() As Integer
		Get
			Return c
		End Get
	End Property
End Class
