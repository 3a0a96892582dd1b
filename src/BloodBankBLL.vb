Imports System.Configuration
Imports System.Data
Imports Mono.Data.Sqlite

Namespace Cylaza.Sysatro.CAS.Domain
    ' Reads the blood bank's whole blood stock and separated components from the database that the
    ' connection string BloodBank in Web.config names (App_Data/schema.sql).
    Public Class BloodBankBLL
        ' The hospital's whole blood bags in stock whose separated flag equals the argument.
        Public Function RetrieveBulkWholeBlood(ByVal separated As Boolean, ByVal hoCode As String) As DataTable
            Return Fill("SELECT StockID, ComponentName, ComponentCode, BagNo, SegmentNo, LotNo, Rack, Volume, BleededDate, ExpiryDate" & _
                " FROM WholeBloodBagStock WHERE IsSeparated = @separated AND HoCode = @hoCode ORDER BY StockID", _
                "@separated", separated, "@hoCode", hoCode)
        End Function

        ' The hospital's separated components; an empty filter matches all, a filled one keeps the rows
        ' whose column contains it. The blood group is that of the whole blood bag.
        Public Function GetWholeBloodSeperatedComponents(ByVal processCode As String, ByVal bleedCode As String, ByVal bloodGroup As String, _
                ByVal wholeBloodBagNo As String, ByVal component As String, ByVal componentBagNo As String, ByVal processedBy As String, _
                ByVal hoCode As String) As DataTable
            Return Fill("SELECT c.ProcessCode, c.SerialCode, c.WholeBloodBagNo, c.Component, c.ComponentBagNo, c.BloodVolume, c.ExpiryDate," & _
                " c.ProcessedDate, c.Remarks, c.ProcessedBy, c.Rack, c.MasterID" & _
                " FROM SeparatedComponent c LEFT JOIN WholeBloodBagStock b ON b.BagNo = c.WholeBloodBagNo AND b.HoCode = c.HoCode" & _
                " WHERE c.HoCode = @hoCode AND ifnull(c.ProcessCode, '') LIKE '%' || @processCode || '%'" & _
                " AND ifnull(c.SerialCode, '') LIKE '%' || @bleedCode || '%' AND ifnull(b.BloodGroup, '') LIKE '%' || @bloodGroup || '%'" & _
                " AND ifnull(c.WholeBloodBagNo, '') LIKE '%' || @wholeBloodBagNo || '%' AND ifnull(c.Component, '') LIKE '%' || @component || '%'" & _
                " AND ifnull(c.ComponentBagNo, '') LIKE '%' || @componentBagNo || '%' AND ifnull(c.ProcessedBy, '') LIKE '%' || @processedBy || '%'" & _
                " ORDER BY c.MasterID", _
                "@processCode", processCode, "@bleedCode", bleedCode, "@bloodGroup", bloodGroup, "@wholeBloodBagNo", wholeBloodBagNo, _
                "@component", component, "@componentBagNo", componentBagNo, "@processedBy", processedBy, "@hoCode", hoCode)
        End Function

        Private Function Fill(ByVal sql As String, ByVal ParamArray namesAndValues() As Object) As DataTable
            Using con As New SqliteConnection(ConfigurationManager.ConnectionStrings("BloodBank").ConnectionString)
                Using cmd As New SqliteCommand(sql, con)
                    For index As Integer = 0 To namesAndValues.Length - 1 Step 2
                        cmd.Parameters.AddWithValue(namesAndValues(index), namesAndValues(index + 1))
                    Next
                    Dim dt As New DataTable
                    Using da As New SqliteDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                    Return dt
                End Using
            End Using
        End Function
    End Class
End Namespace
