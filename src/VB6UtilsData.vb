' Data binding: a bound control finds its data source, and values move between the current
' row of a recordset and the bound property.
Partial Public NotInheritable Class VB6Utils

    ''' <summary>
    ''' The data source behind a DataSource property: a data control or other IVB6DataSource as
    ''' it is, a recordset through its wrapper, and a data source class through the recordset its
    ''' GetDataMember gives for the data member.
    ''' </summary>
    Public Shared Function GetRealDataSource(ByVal dataSource As Object, ByVal dataMember As String) As IVB6DataSource
        If TypeOf dataSource Is IVB6DataSourceClass Then
            Dim data As Object = Nothing
            CType(dataSource, IVB6DataSourceClass).GetDataMember(dataMember, data)
            If data IsNot Nothing Then Return GetRealDataSource(data, dataMember)
        End If
        If TypeOf dataSource Is VB6DataEnvironment Then
            ' A data environment's command binds through the recordset that the command fills.
            Return GetRealDataSource(CType(dataSource, VB6DataEnvironment).Recordsets.FirstOrDefault(Function(rs) TypeOf rs.Source Is ADODB.Command AndAlso String.Equals(CType(rs.Source, ADODB.Command).Name, dataMember, StringComparison.OrdinalIgnoreCase)), dataMember)
        End If
        If TypeOf dataSource Is IVB6DataSource Then Return CType(dataSource, IVB6DataSource)
        If TypeOf dataSource Is ADODB.Recordset Then Return VB6DataSourceWrapper.Create(CType(dataSource, ADODB.Recordset), dataSource)
        Return Nothing
    End Function

    ''' <summary>
    ''' Moves a bound control to the data source that dataSource and dataMember name: it leaves the
    ''' old one's bound controls, joins the new one's and shows its current row.
    ''' </summary>
    Public Shared Function SetRealDataSource(ByVal ctrl As IVB6BoundControl, ByRef realDataSource As IVB6DataSource, ByVal dataSource As Object, ByVal dataMember As String) As IVB6DataSource
        If realDataSource IsNot Nothing Then realDataSource.BoundControls.Remove(ctrl)
        realDataSource = GetRealDataSource(dataSource, dataMember)
        If realDataSource IsNot Nothing AndAlso Not IsDesignMode Then
            If Not realDataSource.BoundControls.Contains(ctrl) Then realDataSource.BoundControls.Add(ctrl)
            realDataSource.UpdateBoundControl(ctrl)
        End If
        Return realDataSource
    End Function

    ''' <summary>
    ''' Shows the newly named field of a bound control's data source.
    ''' </summary>
    Public Shared Sub SetDataField(ByVal ctrl As IVB6BoundControl)
        If ctrl.RealDataSource IsNot Nothing AndAlso Not IsDesignMode Then ctrl.RealDataSource.UpdateBoundControl(ctrl)
    End Sub

    ''' <summary>
    ''' Applies the DataFormat properties a designer packs as "Name=Value|..." (such as
    ''' "Type=1|Format=0.00") to the control's DataFormat, and returns the text kept.
    ''' </summary>
    Public Shared Function SetDataFormatValues(ByVal ctrl As IVB6BoundControl, ByVal value As String) As String
        For Each kv As KeyValuePair(Of String, String) In SplitTagProperty(value)
            If kv.Key <> "Tag" Then CallByName(ctrl.DataFormat, kv.Key, CallType.Let, kv.Value)
        Next
        Return If(value, "")
    End Function

    ''' <summary>
    ''' A field's value as a bound property takes it: Null is "" for text and Nothing otherwise,
    ''' and the bytes of a picture field become an Image.
    ''' </summary>
    Public Shared Function ValueToBoundProperty(Of T)(ByVal value As Object) As T
        If value Is Nothing OrElse TypeOf value Is DBNull Then
            If GetType(T) Is GetType(String) Then Return CType(CObj(""), T)
            Return Nothing
        End If
        If GetType(Image).IsAssignableFrom(GetType(T)) AndAlso TypeOf value Is Byte() Then
            Return CType(CObj(Image.FromStream(New IO.MemoryStream(CType(value, Byte())))), T)
        End If
        Return CType(value, T)
    End Function

    Private Shared Function HasCurrentRow(ByVal rs As ADODB.Recordset) As Boolean
        Return rs IsNot Nothing AndAlso rs.State <> ADODB.ObjectStateEnum.adStateClosed AndAlso Not rs.BOF AndAlso Not rs.EOF
    End Function

    ''' <summary>
    ''' Shows the current row's field in a bound control, through its DataFormat.
    ''' </summary>
    Public Shared Sub UpdateBoundControl(ByVal rs As ADODB.Recordset, ByVal ctrl As IVB6BoundControl)
        If String.IsNullOrEmpty(ctrl.DataField) OrElse Not HasCurrentRow(rs) Then Return
        Dim value As Object = rs.Fields(ctrl.DataField).Value
        If ctrl.DataFormat IsNot Nothing AndAlso ctrl.DataFormat.Type <> VB6StdDataFormat.FormatType.fmtGeneral Then value = ctrl.DataFormat.FormatValue(ctrl, value)
        ctrl.BoundValue = value
        ctrl.DataChanged = False
    End Sub

    ''' <summary>
    ''' Writes a changed bound control's value into the current row, and shows it in the other
    ''' controls bound to the same field.
    ''' </summary>
    Public Shared Sub UpdateDataSource(ByVal rs As ADODB.Recordset, ByVal ctrl As IVB6BoundControl, ByVal otherBoundControls As List(Of IVB6BoundControl))
        If String.IsNullOrEmpty(ctrl.DataField) OrElse Not ctrl.DataChanged OrElse Not HasCurrentRow(rs) Then Return
        Dim value As Object = ctrl.BoundValue
        If ctrl.DataFormat IsNot Nothing AndAlso ctrl.DataFormat.Type <> VB6StdDataFormat.FormatType.fmtGeneral Then value = ctrl.DataFormat.UnformatValue(ctrl, value)
        Dim field As ADODB.Field = rs.Fields(ctrl.DataField)
        field.Value = VB6StdDataFormat.ConvertToFieldType(value, field)
        ctrl.DataChanged = False
        If otherBoundControls Is Nothing Then Return
        For Each other As IVB6BoundControl In otherBoundControls
            If other IsNot ctrl AndAlso String.Equals(other.DataField, ctrl.DataField, StringComparison.OrdinalIgnoreCase) Then UpdateBoundControl(rs, other)
        Next
    End Sub

    ''' <summary>
    ''' The recordset behind a data source, if it has one.
    ''' </summary>
    Public Shared Function GetAdoRecordset(ByVal dataSource As IVB6DataSource) As ADODB.Recordset
        If dataSource Is Nothing Then Return Nothing
        Return TryCast(dataSource.UnderlyingRecordset, ADODB.Recordset)
    End Function

    ''' <summary>
    ''' Goes to a recordset's first row, opening it first when it is closed (reopened then tells
    ''' the caller to close it again); False when that can't be done.
    ''' </summary>
    Public Shared Function RecordsetMoveFirst(ByVal rs As ADODB.Recordset, ByRef reopened As Boolean) As Boolean
        reopened = False
        Try
            If rs.State = ADODB.ObjectStateEnum.adStateClosed Then
                rs.Open()
                reopened = True
            End If
            If Not (rs.BOF AndAlso rs.EOF) Then rs.MoveFirst()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
