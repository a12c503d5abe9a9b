Imports System.Data.SqlTypes
Imports DRAVANIX.BussinessRules
Imports Xunit

''' <summary>
''' The program's own business-rule classes against the SQL Server stand-in: a warehouse
''' (BussinessRules/gudang.vb) goes through insert, list, select one, update and delete.
''' </summary>
Public Class DataLayerTests
    ''' <summary>
    ''' Builds a warehouse with every field set, including an amount with cents, to check that
    ''' decimals survive the round trip.
    ''' </summary>
    Private Shared Function NewGudang(ByVal code As String, ByVal name As String) As gudang
        Dim g As New gudang()
        g.KdGudang = code : g.NmGudang = name : g.Alamat = "Jl. Uji " & code : g.Telepon = "021" : g.AccGudang = "1101"
        g.AmmGudang = New SqlMoney(1500.25D) : g.Discontinue = False
        Return g
    End Function

    Private Shared Function UniqueCode() As String
        ' "T" plus four hex characters of a new Guid gives a five-character code that is very
        ' unlikely to repeat between runs.
        Return "T" & Guid.NewGuid().ToString("N").Substring(0, 4).ToUpperInvariant()
    End Function

    <Fact>
    Public Sub WarehouseIsInsertedListedSelectedUpdatedAndDeleted()
        Dim code As String = UniqueCode()
        Using g As gudang = NewGudang(code, "Gudang Uji")
            Assert.True(g.Insert())
        End Using
        Using g As New gudang()
            ' Assert.Single requires exactly one listed row with this code, so the insert neither
            ' failed nor doubled.
            Assert.Single(g.SelectAll().Select("kdGudang = '" & code & "'"))
            g.KdGudang = code
            Assert.Equal(1, g.SelectOne().Rows.Count)
            Assert.Equal("Gudang Uji", g.NmGudang.Value)
            ' SqlMoney must bring 1500.25 back exactly.
            Assert.Equal(1500.25D, g.AmmGudang.Value)
            g.NmGudang = "Gudang Ubah"
            Assert.True(g.Update())
        End Using
        Using g As New gudang()
            g.KdGudang = code
            g.SelectOne()
            Assert.Equal("Gudang Ubah", g.NmGudang.Value)
            Assert.True(g.Delete())
            ' After Delete, SelectOne answers a table with no rows rather than failing.
            Assert.Equal(0, g.SelectOne().Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub TwoWarehousesStayApart()
        Dim first As String = UniqueCode(), second As String = UniqueCode()
        ' Two warehouses in one Using block. Changing one and deleting the other must leave each
        ' row's own state alone.
        Using a As gudang = NewGudang(first, "Pertama"), b As gudang = NewGudang(second, "Kedua")
            a.Insert() : b.Insert()
            b.NmGudang = "Kedua Ubah" : b.Update()
            a.Delete()
        End Using
        Using g As New gudang()
            g.KdGudang = first
            Assert.Equal(0, g.SelectOne().Rows.Count)
            g.KdGudang = second
            Assert.Equal(1, g.SelectOne().Rows.Count)
            Assert.Equal("Kedua Ubah", g.NmGudang.Value)
        End Using
    End Sub

    <Fact>
    Public Sub UnknownProcedureGivesNoRowsAndNoError()
        Using r As New reorderPO()
            r.Kdgudang = "G01"
            ' As the test name says, the procedure behind SelectOne is unknown to the database.
            ' The call must still give an empty table, not Nothing or an exception.
            Dim table As DataTable = r.SelectOne()
            Assert.NotNull(table)
            Assert.Equal(0, table.Rows.Count)
        End Using
    End Sub
End Class
