''' <summary>The rules of TPMatrix, Rational and the matrix file that the program rests on.</summary>
Public Class RuleTests

    ''' <summary>
    ''' Lists the store capacities, then "|", then the shop capacities, for example "5 0 10 | 15 0".
    ''' </summary>
    Private Shared Function Caps(m As TPMatrix) As String
        Dim s As New List(Of String)
        For i As Integer = 0 To m.StoresCount - 1
            s.Add(m.StoreCaps(i).ToString())
        Next
        s.Add("|")
        For j As Integer = 0 To m.ShopsCount - 1
            s.Add(m.ShopCaps(j).ToString())
        Next
        Return String.Join(" ", s)
    End Function

    <Fact>
    Public Sub CapacitySettersKeepSupplyEqualToDemand()
        Dim m As New TPMatrix(3, 2)
        ' A store rise from 0 to 5, and then 10, is matched on shop 0. Lowering store 2 from 10 to
        ' 6 raises store 0 by 4 instead, and lowering shop 0 to 3 moves 12 onto shop 1.
        m.StoreCaps(0) = 5
        m.StoreCaps(2) = 10
        Assert.Equal("5 0 10 | 15 0", Caps(m))
        m.StoreCaps(2) = 6
        Assert.Equal("9 0 6 | 15 0", Caps(m))
        m.ShopCaps(0) = 3
        Assert.Equal("9 0 6 | 3 12", Caps(m))

        Dim oneStore As New TPMatrix(1, 2)
        oneStore.ShopCaps(0) = 3
        oneStore.ShopCaps(1) = 5
        ' With one store, lowering it from 8 to 4 takes shops 3 and 5 down to 0 and 4.
        oneStore.StoreCaps(0) = 4
        Assert.Equal("4 | 0 4", Caps(oneStore))
    End Sub

    <Fact>
    Public Sub SettersRefuseNegativeValuesAndCapacitiesOnceABasisExists()
        Dim m As New TPMatrix(2, 2)
        m.StoreCaps(0) = 5
        Assert.Throws(Of ArgumentException)(Sub() m.StoreCaps(1) = -1)
        Assert.Throws(Of ArgumentException)(Sub() m.ShopCaps(1) = -1)
        Assert.Throws(Of ArgumentException)(Sub() m.Prices(0, 0) = -1)
        ' Refused values leave the capacities and the price unchanged.
        Assert.Equal("5 0 | 5 0", Caps(m))
        Assert.Equal("0", m.Prices(0, 0).ToString())
        m.NorthWestCorner()
        ' Once NorthWestCorner has built a basis, both capacity setters throw. A matrix with zero
        ' stores is refused at construction.
        Assert.Throws(Of InvalidOperationException)(Sub() m.StoreCaps(0) = 1)
        Assert.Throws(Of InvalidOperationException)(Sub() m.ShopCaps(0) = 1)
        Assert.Throws(Of ArgumentException)(Function() New TPMatrix(0, 2))
    End Sub

    <Fact>
    Public Sub ABasePriceRecalculatesThePotentials()
        Dim m As New TPMatrix(2, 2)
        m.StoreCaps(0) = 5
        m.StoreCaps(1) = 5
        m.ShopCaps(0) = 5
        m.NorthWestCorner()
        ' Potentials exist only once a basis exists. With all prices 0, every sum is 0.
        Assert.Throws(Of InvalidOperationException)(Function() New TPMatrix(1, 1).PotentialSum(0, 0))
        Assert.Equal("0", m.PotentialSum(1, 0).ToString())
        ' Changing a price in the basis recomputes the potentials. Through the zero base cell
        ' (1,0), shop 1's potential becomes 4, so sum (0,1) is 4.
        m.Prices(1, 1) = 4
        Assert.Equal("4", m.PotentialSum(0, 1).ToString())
    End Sub

    <Fact>
    Public Sub ProposalTakesTheSmallerCellOnEqualQuantitiesAndRefusesABaseCell()
        ' North-west corner gives (0,0) 10, (1,0) 0, (1,1) 10: a degenerate basis.
        Dim m As New TPMatrix(2, 2), loser As Coord
        m.StoreCaps(0) = 10
        m.StoreCaps(1) = 10
        m.ShopCaps(0) = 10
        m.NorthWestCorner()
        Assert.True(m.IsBase(1, 0))
        Assert.Equal("0", m.Quantity(1, 0).ToString())
        ' A cell already in the basis cannot enter it.
        Assert.Throws(Of ArgumentException)(Function() m.ProposeBaseChange(0, 0, loser))
        ' The cycle is (0,1)+ (0,0)− (1,0)+ (1,1)−. Both minus cells hold 10, and the tie goes to
        ' (0,0).
        Dim cycle = m.ProposeBaseChange(0, 1, loser)
        Assert.Equal(4, cycle.Count)
        Assert.Equal(New Coord(0, 1), cycle(0))
        Assert.Equal(New Coord(0, 0), loser)
        m.ChangeBase()
        Assert.Equal("10", m.Quantity(0, 1).ToString())
        Assert.Equal("10", m.Quantity(1, 0).ToString())
        Assert.False(m.IsBase(0, 0))
    End Sub

    <Fact>
    Public Sub RationalsReduceParseAndCompare()
        ' Fractions are reduced, and a negative divisor moves the sign onto the result.
        Assert.Equal("2/3", New Rational(4, 6).ToString())
        Assert.Equal("-3/4", Rational.Parse("-3/4").ToString())
        Assert.Equal("5/6", (Rational.Parse("1/2") + Rational.Parse("1/3")).ToString())
        Assert.Equal("3/2", (Rational.Parse("3/4") / Rational.Parse("1/2")).ToString())
        Assert.Equal("-3/2", (Rational.Parse("1/2") / Rational.Parse("-1/3")).ToString())
        Assert.True(Rational.Parse("2/3") > Rational.Parse("3/5"))
        ' Comparison with an Integer works, and equal values with different forms compare equal.
        Assert.True(Rational.Parse("3/4") < Integer.MaxValue)
        Assert.True(Rational.Parse("2/4") = Rational.Parse("1/2"))
        Assert.Throws(Of ArgumentException)(Function() New Rational(1, 0))
        Assert.Throws(Of FormatException)(Function() Rational.Parse("abc"))
    End Sub

    <Fact>
    Public Sub AShortOrNegativeMatrixFileIsRefused()
        Dim file As String = IO.Path.GetTempFileName()
        Try
            ' Only three of the four prices are given, which throws InvalidOperationException.
            IO.File.WriteAllText(file, "2 2 5 5 5 5 1 2 3")
            Assert.Throws(Of InvalidOperationException)(Function() MainWnd.ReadMatrix(file))
            ' A negative capacity is refused with ArgumentException, as the capacity setters
            ' refuse it.
            IO.File.WriteAllText(file, "1 1 -5 -5 1")
            Assert.Throws(Of ArgumentException)(Function() MainWnd.ReadMatrix(file))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub
End Class
