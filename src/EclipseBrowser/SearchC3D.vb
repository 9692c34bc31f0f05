''' <summary>
''' Search back end for an item's C3D data. Values come from item.C3D, and the file dates come from
''' the file on disk.
''' </summary>
Class SearchC3D
    Inherits SearchBase
    Sub New(ByRef scheme As SearchSchemeEntry)
        MyBase.New(scheme)
    End Sub

    ''' <summary>
    ''' The other members read item.C3D without checking it first, so callers check this before
    ''' using them.
    ''' </summary>
    Friend Overrides Function Exists(ByRef item As EclipseItem) As Boolean
        Return item.C3DExists
    End Function
    Friend Overrides Function GetEventPairs(ByRef item As EclipseItem, ByVal startEvent As C3DLibrary.EC3DValnebexEventTypes, ByVal endEvent As C3DLibrary.EC3DValnebexEventTypes) As Single(,)
        Return item.C3D.GetEventPairs(startEvent, endEvent)
    End Function
    Friend Overrides Function GetEvents(ByRef item As EclipseItem, ByVal startEvent As C3DLibrary.EC3DValnebexEventTypes) As Single()
        Return item.C3D.GetEvents(startEvent)
    End Function
    Friend Overrides Function GetParameter(ByRef item As EclipseItem, ByVal groupName As String, ByVal paramName As String, Optional ByVal searchUpwards As Boolean = False) As SType
        ' searchUpwards is not used here, so only the trial's own C3D parameters are read.
        Return SType.CreateType(item.C3D.GetParameterValue(groupName, paramName, 0, Nothing))
    End Function

    ''' <summary>
    ''' Extracts values from a time series variable.
    ''' </summary>
    ''' <param name="varName">The variable name of the time series.</param>
    ''' <paramref name="comp">The time series component.</paramref>
    ''' <paramref name="startEvent">The start event.</paramref>
    ''' <paramref name="endEvent">The end event.</paramref>
    ''' <remarks>
    ''' Values are retrieved according to:<br/>
    ''' - endEvent = NONE: the sample at each occurrence of startEvent.<br/>
    ''' - startEvent = NONE: all time samples available.<br/>
    ''' - startEvent and endEvent unspecified: all time samples available.<br/>
    ''' - startEvent and endEvent specified: pairs (subjected to restrictions)<br/>
    ''' </remarks>
    Friend Overrides Function GetValueFromTimeSeries(ByRef item As EclipseItem, ByVal varName As String, ByVal comp As Integer, ByVal startEvent As C3DLibrary.EC3DValnebexEventTypes, ByVal endEvent As C3DLibrary.EC3DValnebexEventTypes, ByRef searchObject As TimeSeriesSearchResult) As TimeSeriesSearchResult
        'Get C3DTrajectory
        Dim trajectory As C3DLibrary.C3DTrajectory = item.C3D.GetTrajectory(varName)

        'Gather values depending on the event types and their configuration
        If startEvent = C3DLibrary.EC3DValnebexEventTypes.NONE Then
            'Output all samples independently of the events / CASE startEvent = NONE
            Dim values As C3DLibrary.C3DType() = trajectory.GetAllValues(comp)
            ' Samples are accumulated first and Calc runs once afterwards, so the whole trial
            ' gives one computed result. Invalid samples are left out.
            For Each val As C3DLibrary.C3DType In values
                If val.IsValid Then searchObject.AddBeforeCalc(val.ToDouble)
            Next
            searchObject.Calc()
        Else
            If endEvent = C3DLibrary.EC3DValnebexEventTypes.NONE Then
                'Value at each start event
                Dim eventTimes As Single() = item.C3D.GetEvents(startEvent)
                ' Each valid sample at an event is added on its own and no Calc follows, so there
                ' is one value per event occurrence. An invalid sample means that event gives
                ' nothing.
                Dim c3dvalue As C3DLibrary.C3DType 'CASE startEvent = CHOSEN AND endEvent = NONE
                For Each evnt As Single In eventTimes
                    c3dvalue = trajectory.GetValueAt(evnt, comp)
                    If c3dvalue.IsValid Then searchObject.Add(c3dvalue.ToDouble)
                Next
            Else
                'Pairs
                'Get event pairs
                Dim eventPairs As Single(,) = item.C3D.GetEventPairs(startEvent, endEvent)
                ' Each row is one pair: column 0 is the start time and column 1 is the end time.
                ' With no pairs, nothing is added.
                For i As Integer = 0 To eventPairs.GetLength(0) - 1
                    Dim c3dNorm As C3DLibrary.C3DType() = trajectory.GetTimeNormalizedValuesBetween(eventPairs(i, 0), eventPairs(i, 1), 101, C3DLibrary.EC3DTrajectoryComponent.TIME_RELATIVE)

                    'Collect all the values of the event pair
                    Dim values As C3DLibrary.C3DType() = trajectory.GetValuesBetween(eventPairs(i, 0), eventPairs(i, 1), comp)
                    ' AddBeforeCalc must come before Calc. Calling Calc inside the loop gives one
                    ' computed result per event pair, built only from that pair's valid samples.
                    For Each amp As C3DLibrary.C3DType In values
                        If amp.IsValid Then searchObject.AddBeforeCalc(amp.ToDouble)
                    Next

                    'Compute the result and add it to searchObject
                    searchObject.Calc()
                Next
            End If
        End If

        Return searchObject
    End Function
    Friend Overrides Function GetCreationDate(ByRef item As EclipseItem) As SType
        ' The dates describe the file entry, not data inside the C3D. If the file is missing, the
        ' result is Unknown instead of an exception.
        Dim c3dPath As String = IO.Path.Combine(item.Folder, item.Name & Globals.ExtensionsList(EFileExtensions.C3D))
        If IO.File.Exists(c3dPath) Then
            Return New SDate(IO.File.GetCreationTime(c3dPath))
        Else
            Return SType.Unknown
        End If
    End Function
    Friend Overrides Function GetLastModifiedDate(ByRef item As EclipseItem) As SType
        ' This uses the same path as the creation date. A missing file gives Unknown.
        Dim c3dPath As String = IO.Path.Combine(item.Folder, item.Name & Globals.ExtensionsList(EFileExtensions.C3D))
        If IO.File.Exists(c3dPath) Then
            Return New SDate(IO.File.GetLastWriteTime(c3dPath))
        Else
            Return SType.Unknown
        End If
    End Function
End Class
