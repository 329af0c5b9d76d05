''' <summary>
''' What the sample forms share: the address their links open, the indent of a listed item in
''' their descriptions, and the land price table that sample07 shows as sample06 does.
''' </summary>
Module SampleCommon

    Function LinkAddress() As String
        Return "http://www.gridvendor.example/raltalia/"
    End Function

    Function FewSpace() As String
        Return "        "
    End Function

    ''' <summary>
    ''' Fills the grid with the table IndexOfUrbanLandPrice of Sample1.mdb under one fixed row of
    ''' column titles, a record a row.
    ''' </summary>
    Sub IndexOfUrbanLandPrice(ByVal grid As ZenvoTo.RaltaLia.RaltaLia)
        Dim accessConnection As New System.Data.OleDb.OleDbConnection
        accessConnection.ConnectionString = _
            "Provider=""Microsoft.ACE.OLEDB.12.0"";Data Source=""" + My.Application.Info.DirectoryPath + "\Sample1.mdb"""
        accessConnection.Open()
        Dim cmd As System.Data.OleDb.OleDbCommand = accessConnection.CreateCommand
        cmd.CommandText = "select * from IndexOfUrbanLandPrice"
        Dim reader As System.Data.OleDb.OleDbDataReader = cmd.ExecuteReader
        Dim titles() As String = {"年", "全国平均", "全国商業地", "全国住宅地", "六大都平均", "六大都商業地", "六大都住宅地", "市街地平均", "市街地商業地", "市街地住宅地"}
        With grid
            .Rows = 1
            .Cols = titles.Length
            .FixedRows = 1
            For c As Integer = 0 To titles.Length - 1
                .Values.ValueString(0, c) = titles(c)
            Next
            While reader.Read
                .Rows += 1
                For c As Integer = 0 To titles.Length - 1
                    .Values.ValueString(.Rows - 1, c) = reader.GetDouble(c).ToString
                Next
            End While
        End With
        reader.Close()
        cmd.Dispose()
        accessConnection.Close()
        accessConnection.Dispose()
    End Sub

End Module
