' Keeps a small rail network's state in dictionaries keyed by train or station name (each train's
' route, priority and current station, and each station's condition level) and runs its routing,
' simulation and report methods against that shared state. Initialize, or ResetSystem, fills the
' dictionaries; the station links are fixed in GetConnections, and CalculateRouteCost charges each
' station entered 1 plus 2.5 per condition level. Route searches feed UpdateTrainRoute, which puts
' the new list in place and logs to routeChangeHistory. UpdateTrainPositions and PredictConflicts
' step trains one station along their routes, and DetectConflicts flags stations holding two or
' more trains. The same state drives the safety, maintenance, delay and load estimates, an audit
' hash chain built from the log, and several randomized searchers whose candidate routes
' CalculateRouteFitness scores.
Namespace WeldaRo
    ''' <summary>
    ''' trainRoutes maps each train to its ordered stations. FindAlternativeRoute, OptimizeRoutes
    ''' and OptimizeRoutesByPriority take the last entry as the destination, and
    ''' UpdateTrainPositions and PredictConflicts step trains along the list one station at a time.
    ''' </summary>
    Public Class SmartTrainManager
        ' 智能列车运行管理系统
        ' 实现智能化的列车运行调度和管理
        ' 包括自动路由优化和实时状态监控
        Private trainRoutes As New Dictionary(Of String, List(Of String))
        ''' <summary>
        ''' Station name to condition level. Its keys double as the station list for BuildRoute,
        ''' CalculateRouteFitness, InitializePopulation and the maintenance and bottleneck methods,
        ''' and the fitness code takes the first and last keys as a route's required ends.
        ''' CalculateRouteCost, GetStationSpeedFactor and CalculateMaintenanceRisk index it
        ''' directly, so a station it lacks makes them throw KeyNotFoundException.
        ''' </summary>
        Private trackConditions As New Dictionary(Of String, Integer)
        ''' <summary>
        ''' Smaller values come first. ResolveConflicts leaves the train with the smallest value on
        ''' its route, and OptimizeRoutesByPriority visits trains from smallest to largest;
        ''' SetTrainPriority keeps values within 1-10.
        ''' </summary>
        Private trainPriorities As New Dictionary(Of String, Integer)
        ''' <summary>
        ''' Train name to the station it stands at. Two trains sharing a station is what
        ''' DetectConflicts and PredictConflicts report. Many methods look a train up here and in
        ''' trainRoutes together, so a train needs an entry in both.
        ''' </summary>
        Private currentTrainPositions As New Dictionary(Of String, String)
        ''' <summary>
        ''' Entries have the form "{time}: {message}". CreateAuditTrail splits each one at its first
        ''' ": ", and GetSystemStatistics counts them. ResetSystem keeps the log; only
        ''' ClearRouteChangeHistory empties it.
        ''' </summary>
        Private routeChangeHistory As New List(Of String)
        ''' <summary>
        ''' Free text: Initialize sets "Ready", EmergencyStop sets "Emergency Stop" and
        ''' ImportFromXml sets "Data Imported". It is only shown, in the status report and the XML
        ''' export.
        ''' </summary>
        Private systemStatus As String
        ''' <summary>
        ''' Only Initialize and UpdateTrainPositions set this. CheckSystemHealth reports an issue
        ''' once it is more than five minutes old.
        ''' </summary>
        Private lastUpdateTime As DateTime

        ' 初始化系统
        Public Sub Initialize()
            ' Every entry is added with Add, which throws ArgumentException for a key already
            ' present. A second call without clearing first therefore fails, which is why
            ' ResetSystem clears the dictionaries before calling it.
            systemStatus = "Initializing"
            lastUpdateTime = DateTime.Now

            ' 初始化线路信息
            trainRoutes.Add("Train001", New List(Of String) From {"A", "B", "C", "D", "E"})
            trainRoutes.Add("Train002", New List(Of String) From {"E", "D", "C", "B", "A"})
            trainRoutes.Add("Train003", New List(Of String) From {"A", "C", "E"})

            ' 初始化轨道状态（0=正常，1=警告，2=危险）
            trackConditions.Add("A", 0)
            trackConditions.Add("B", 0)
            trackConditions.Add("C", 1)
            trackConditions.Add("D", 0)
            trackConditions.Add("E", 0)

            ' 初始化列车优先级
            trainPriorities.Add("Train001", 3)
            trainPriorities.Add("Train002", 5)
            trainPriorities.Add("Train003", 1)

            ' 初始化列车位置
            currentTrainPositions.Add("Train001", "A")
            currentTrainPositions.Add("Train002", "E")
            currentTrainPositions.Add("Train003", "A")

            systemStatus = "Ready"
        End Sub

        ' 计算最优路线
        Public Function FindOptimalRoute(trainId As String, destination As String) As List(Of String)
            ' Breadth-first search over simple paths: each path goes on to any station not already
            ' on that path, so every simple path to the destination is costed and the cheapest wins.
            Dim startPosition As String = currentTrainPositions(trainId)
            ' An unknown trainId makes the position lookup above throw KeyNotFoundException. The
            ' work grows with the number of simple paths, which stays small on the fixed
            ' five-station graph.
            Dim pending As New Queue(Of Tuple(Of String, List(Of String)))
            Dim bestRoute As List(Of String) = Nothing
            ' Starting at Double.MaxValue lets the first path that reaches the destination become
            ' the best.
            Dim bestCost As Double = Double.MaxValue

            ' Each queued item pairs the station reached with the path that reached it. If the
            ' destination is the start, this one-station path costs 0 and is returned.
            pending.Enqueue(New Tuple(Of String, List(Of String))(startPosition, New List(Of String) From {startPosition}))

            ' 查找所有可能的路线
            While pending.Count > 0
                Dim current As Tuple(Of String, List(Of String)) = pending.Dequeue()
                Dim node As String = current.Item1
                Dim currentPath As List(Of String) = current.Item2

                ' A path ends at the destination, so every path that arrives at it is costed.
                If node = destination Then
                    ' 找到一条路由
                    Dim cost As Double = CalculateRouteCost(currentPath)
                    ' The strict comparison keeps the earlier of two equal-cost paths. The queue
                    ' hands out shorter paths first, so a tie goes to the path with fewer
                    ' stations, and then to the order GetConnections lists.
                    If cost < bestCost Then
                        bestCost = cost
                        bestRoute = New List(Of String)(currentPath)
                    End If
                    Continue While
                End If

                ' 获取当前点的所有连接
                For Each neighbor As String In GetConnections(node)
                    ' Skipping stations already on the path keeps every path simple, which is what
                    ' ends the loop. newPath is a fresh copy, so branches leaving the same station
                    ' don't share a list.
                    If Not currentPath.Contains(neighbor) Then
                        Dim newPath As New List(Of String)(currentPath)
                        newPath.Add(neighbor)
                        pending.Enqueue(New Tuple(Of String, List(Of String))(neighbor, newPath))
                    End If
                Next
            End While

            ' Example with the Initialize data, Train001 from A to E: A-C-E costs 3.5 + 1 = 4.5,
            ' A-B-D-E costs 1 + 1 + 1 = 3, and every other path costs more, so A-B-D-E comes back.
            ' An unreachable or unknown destination leaves bestRoute Nothing and yields an empty
            ' list.
            Return If(bestRoute, New List(Of String)())
        End Function

        ' 计算路线成本
        Private Function CalculateRouteCost(route As List(Of String)) As Double
            ' Each hop is charged to the station it enters, and the first station costs nothing.
            ' For A-C-E with C at level 1: C adds 1 + 2.5 = 3.5 and E adds 1, for 4.5 in total.
            ' Adjacency is not checked here. A station missing from trackConditions makes the
            ' lookup throw KeyNotFoundException.
            Dim totalCost As Double = 0

            ' With zero or one station the upper bound is below 0, so the loop doesn't run and the
            ' cost is 0.
            For i As Integer = 0 To route.Count - 2
                Dim toStation As String = route(i + 1)

                ' 基础成本为1
                Dim baseCost As Double = 1

                ' 加上轨道状况的影响
                Dim conditionCost As Double = trackConditions(toStation) * 2.5 ' 状况越差，成本越高

                totalCost += baseCost + conditionCost
            Next

            Return totalCost
        End Function

        ' 获取节点的连接
        Private Function GetConnections(station As String) As List(Of String)
            ' The links are fixed and symmetric: every pair listed also appears from the other
            ' end. Any other name, Nothing included, gets an empty list. A new list is built on
            ' each call, so callers may keep or change it.
            Dim connections As New List(Of String)

            Select Case station
                Case "A"
                    connections.AddRange(New String() {"B", "C"})
                Case "B"
                    connections.AddRange(New String() {"A", "C", "D"})
                Case "C"
                    connections.AddRange(New String() {"A", "B", "D", "E"})
                Case "D"
                    connections.AddRange(New String() {"B", "C", "E"})
                Case "E"
                    connections.AddRange(New String() {"C", "D"})
            End Select

            Return connections
        End Function

        ' 更新列车路线
        Public Sub UpdateTrainRoute(trainId As String, newRoute As List(Of String))
            ' Unknown trains are ignored and nothing is logged. The caller's list object itself is
            ' stored, so later changes to it show up in the route. The train's current station is
            ' not moved.
            If trainRoutes.ContainsKey(trainId) Then
                trainRoutes(trainId) = newRoute
                routeChangeHistory.Add($"{DateTime.Now}: Route changed for {trainId}")
            End If
        End Sub

        ' 更新轨道状况
        Public Sub UpdateTrackConditions(newConditions As Dictionary(Of String, Integer))
            ' Only stations already known are updated; a name absent from trackConditions is
            ' dropped rather than added.
            For Each condition In newConditions
                If trackConditions.ContainsKey(condition.Key) Then
                    trackConditions(condition.Key) = condition.Value
                End If
            Next
        End Sub

        ' 检测路线冲突
        Public Function DetectConflicts() As List(Of String)
            Dim conflicts As New List(Of String)
            Dim positionCounts As New Dictionary(Of String, Integer)

            ' 检查每个位置上的列车数量
            For Each entry In currentTrainPositions
                If positionCounts.ContainsKey(entry.Value) Then
                    positionCounts(entry.Value) += 1
                    ' Reporting only when the second train arrives gives one message per station,
                    ' however many trains share it. ResolveConflicts reads the station back out of
                    ' this exact wording.
                    If positionCounts(entry.Value) = 2 Then
                        conflicts.Add($"Conflict at position {entry.Value}")
                    End If
                Else
                    positionCounts.Add(entry.Value, 1)
                End If
            Next

            Return conflicts
        End Function

        ' 自动调整路线以避免冲突
        Public Sub ResolveConflicts()
            ' Only routes change here; positions stay where they are. DetectConflicts therefore
            ' keeps reporting the same stations until UpdateTrainPositions moves the trains.
            Dim conflicts As List(Of String) = DetectConflicts()

            If conflicts.Count > 0 Then
                For Each conflict As String In conflicts
                    ' Gets the station name back by stripping the prefix DetectConflicts writes,
                    ' so the two texts must match.
                    Dim position As String = conflict.Replace("Conflict at position ", "").Trim()
                    Dim trainsAtPosition As New List(Of String)

                    ' 找出冲突位置上的所有列车
                    For Each entry In currentTrainPositions
                        If entry.Value = position Then
                            trainsAtPosition.Add(entry.Key)
                        End If
                    Next

                    ' 按优先级排序
                    trainsAtPosition.Sort(Function(firstTrain As String, secondTrain As String) trainPriorities(firstTrain).CompareTo(trainPriorities(secondTrain)))

                    ' 从第二高优先级开始尝试重新路由
                    For i As Integer = 1 To trainsAtPosition.Count - 1
                        ' The sort puts the smallest priority value first. That train keeps its
                        ' route, and each later one goes to FindAlternativeRoute. A train without
                        ' a trainPriorities entry makes the comparison throw. List.Sort is
                        ' unstable, so trains with equal priorities may come out in either order.
                        Dim trainId As String = trainsAtPosition(i)
                        ' Example with the Initialize data: Train001 (3) and Train003 (1) share A,
                        ' so Train001 is rerouted. FindShortestPath from A to E returns A-C-E,
                        ' which becomes its route.
                        Dim alternativeRoute As List(Of String) = FindAlternativeRoute(trainId, position)

                        ' An empty result (train already at its destination, empty route, or no
                        ' path) leaves the route as it was.
                        If alternativeRoute.Count > 0 Then
                            UpdateTrainRoute(trainId, alternativeRoute)
                        End If
                    Next
                Next
            End If
        End Sub

        Private Function FindAlternativeRoute(trainId As String, avoidPosition As String) As List(Of String)
            ' The station to avoid is the train's own station when ResolveConflicts calls this,
            ' and a hotspot further along when RerouteDynamically does. An unknown train makes
            ' either lookup throw.
            Dim startPosition As String = currentTrainPositions(trainId)
            Dim destination As String = trainRoutes(trainId).LastOrDefault()

            ' An empty route gives Nothing from LastOrDefault, and a train already at its
            ' destination needs no path. Both cases return an empty list, which the callers treat
            ' as no change.
            If String.IsNullOrEmpty(destination) OrElse startPosition = destination Then
                Return New List(Of String)
            End If

            Return FindShortestPath(startPosition, destination, avoidPosition)
        End Function

        ' 查找站点最少的路径（避开指定站点，起点除外）
        Private Function FindShortestPath(startPosition As String, destination As String, avoidPosition As String) As List(Of String)
            ' The visited set means each station is expanded once. The first path to reach the
            ' destination therefore has the fewest stations, which need not be the lowest
            ' CalculateRouteCost.
            Dim visited As New HashSet(Of String)
            Dim pending As New Queue(Of Tuple(Of String, List(Of String)))

            pending.Enqueue(New Tuple(Of String, List(Of String))(startPosition, New List(Of String) From {startPosition}))

            While pending.Count > 0
                Dim current As Tuple(Of String, List(Of String)) = pending.Dequeue()
                Dim node As String = current.Item1
                Dim currentPath As List(Of String) = current.Item2

                If node = destination Then
                    Return currentPath
                End If

                ' The avoided station is excluded when queued, so only stations after the start are
                ' avoided; the start itself, where a train in conflict stands, is left behind.
                If visited.Contains(node) Then
                    Continue While
                End If

                visited.Add(node)

                For Each neighbor As String In GetConnections(node)
                    ' A Nothing avoidPosition, as GenerateEvacuationRoutes passes, is compared as
                    ' an empty string, so no station is excluded. If the avoided station is the
                    ' destination, it is never queued and the result is empty, unless the start is
                    ' already the destination.
                    If Not visited.Contains(neighbor) AndAlso neighbor <> avoidPosition Then
                        Dim newPath As New List(Of String)(currentPath)
                        newPath.Add(neighbor)
                        pending.Enqueue(New Tuple(Of String, List(Of String))(neighbor, newPath))
                    End If
                Next
            End While

            ' Reached when the queue runs out without the destination: either no path exists or
            ' the destination is not a station GetConnections knows.
            Return New List(Of String)
        End Function

        ' 更新所有列车的位置基于当前路线
        Public Sub UpdateTrainPositions()
            ' Each train with a non-empty route moves exactly one station per call. Example with
            ' the Initialize data: Train001 goes A to B, Train002 E to D and Train003 A to C.
            For Each routeEntry As KeyValuePair(Of String, List(Of String)) In trainRoutes
                Dim trainId As String = routeEntry.Key
                Dim route As List(Of String) = routeEntry.Value

                If route.Count > 0 Then
                    ' A position not on the route gives IndexOf -1, which moves the train to the
                    ' route's first station. A train with a route but no position makes the lookup
                    ' throw KeyNotFoundException.
                    Dim curPosIndex As Integer = route.IndexOf(currentTrainPositions(trainId))
                    ' At the last station the index equals Count - 1, so the train stays where it
                    ' is.
                    If curPosIndex < route.Count - 1 Then
                        currentTrainPositions(trainId) = route(curPosIndex + 1)
                    End If
                End If
            Next

            ' Stamped even when no train moved, and CheckSystemHealth measures from this time.
            lastUpdateTime = DateTime.Now
        End Sub

        ' 生成系统状态报告
        Public Function GenerateStatusReport() As String
            Dim report As New System.Text.StringBuilder()

            report.AppendLine($"System Status: {systemStatus}")
            report.AppendLine($"Last Update: {lastUpdateTime}")
            report.AppendLine("Train Positions:")

            For Each position As KeyValuePair(Of String, String) In currentTrainPositions
                report.AppendLine($"  {position.Key}: {position.Value}")
            Next

            report.AppendLine("Track Conditions:")
            For Each condition As KeyValuePair(Of String, Integer) In trackConditions
                ' Any value other than 0 or 1 shows as Critical, including out-of-range levels
                ' that UpdateTrackConditions or ImportFromXml may store.
                Dim conditionText As String = If(condition.Value = 0, "Good", If(condition.Value = 1, "Warning", "Critical"))
                report.AppendLine($"  {condition.Key}: {conditionText}")
            Next

            Dim conflicts As List(Of String) = DetectConflicts()
            report.AppendLine($"Active Conflicts: {conflicts.Count}")

            Return report.ToString()
        End Function

        ' 紧急停止所有列车
        Public Sub EmergencyStop()
            ' Only the status and the log change; routes and positions stay as they are. The
            ' status holds until Initialize, ResetSystem or ImportFromXml sets another.
            systemStatus = "Emergency Stop"
            routeChangeHistory.Add($"{DateTime.Now}: EMERGENCY STOP ACTIVATED")
        End Sub

        ' 重置系统
        Public Sub ResetSystem()
            ' The dictionaries must be cleared before Initialize because it uses Add, and
            ' Initialize then overwrites "Resetting" with "Ready". The history is kept and gains a
            ' reset entry. Trains or stations added after startup are gone afterwards.
            systemStatus = "Resetting"
            trainRoutes.Clear()
            trackConditions.Clear()
            trainPriorities.Clear()
            currentTrainPositions.Clear()
            Initialize()
            routeChangeHistory.Add($"{DateTime.Now}: System reset completed")
        End Sub

        ' 获取列车优先级
        Public Function GetTrainPriority(trainId As String) As Integer
            ' A train without an entry is reported as 10, the top of the range SetTrainPriority
            ' allows.
            Return If(trainPriorities.ContainsKey(trainId), trainPriorities(trainId), 10)
        End Function

        ' 设置列车优先级
        Public Sub SetTrainPriority(trainId As String, priority As Integer)
            ' A priority can be added for a train that has no route. OptimizeRoutesByPriority
            ' looks up a route for every key here, so that lookup would throw
            ' KeyNotFoundException.
            If trainPriorities.ContainsKey(trainId) Then
                ' Clamped into range: 0 becomes 1 and 15 becomes 10.
                trainPriorities(trainId) = Math.Max(1, Math.Min(10, priority)) ' 限制优先级在1-10之间
            Else
                trainPriorities.Add(trainId, Math.Max(1, Math.Min(10, priority)))
            End If
        End Sub

        ' 预测列车位置
        Public Function PredictConflicts(minutes As Integer) As List(Of String)
            ' Steps a copy of the positions forward one station per minute, with the same rules as
            ' UpdateTrainPositions, so the real positions are left alone. Each station shared at
            ' each minute is reported. With the Initialize data, minute 2 puts Train001 and
            ' Train002 at C, and from minute 4 on Train001 and Train003 both sit at E, so E is
            ' reported for every later minute. A minutes value of 0 or less gives an empty list.
            Dim predictions As New List(Of String)

            ' 创建当前位置的副本
            Dim positions As New Dictionary(Of String, String)(currentTrainPositions)

            ' 预测未来的位置
            For minute As Integer = 1 To minutes
                Dim nextPositions As New Dictionary(Of String, String)

                For Each entry In positions
                    Dim trainId As String = entry.Key
                    Dim position As String = entry.Value
                    ' Each positioned train needs a route entry or this lookup throws. A train at
                    ' its last station, or one with an empty route, stays where it is.
                    Dim route As List(Of String) = trainRoutes(trainId)
                    Dim index As Integer = route.IndexOf(position)

                    If index < route.Count - 1 Then
                        nextPositions(trainId) = route(index + 1)
                    Else
                        nextPositions(trainId) = position ' 已到达终点
                    End If
                Next

                ' 更新位置副本以模拟下一个时间点
                positions = nextPositions

                ' 检查预测的冲突
                Dim positionCounts As New Dictionary(Of String, Integer)
                ' Counted the same way as DetectConflicts: one message per shared station per
                ' minute, worded as IdentifyConflictPatterns expects.
                For Each predicted In positions
                    If positionCounts.ContainsKey(predicted.Value) Then
                        positionCounts(predicted.Value) += 1
                        If positionCounts(predicted.Value) = 2 Then
                            predictions.Add($"Predicted conflict at {predicted.Value} in {minute} minutes")
                        End If
                    Else
                        positionCounts.Add(predicted.Value, 1)
                    End If
                Next
            Next

            Return predictions
        End Function

        ' 自动优化路线
        Public Sub OptimizeRoutes()
            ' ToList takes a snapshot, so routeEntry.Value is still the old route when it is
            ' compared, and UpdateTrainRoute can replace entries without disturbing the loop.
            For Each routeEntry As KeyValuePair(Of String, List(Of String)) In trainRoutes.ToList()
                Dim trainId As String = routeEntry.Key
                Dim destination As String = routeEntry.Value.LastOrDefault()

                ' Trains with an empty route are skipped. The search starts at the current
                ' station, so an accepted route drops the stations already passed.
                If Not String.IsNullOrEmpty(destination) Then
                    ' 寻找更优路线
                    Dim betterRoute As List(Of String) = FindOptimalRoute(trainId, destination)

                    ' 如果找到更优路线且与当前不同，则更新
                    If betterRoute.Count > 0 AndAlso Not RoutesAreEqual(routeEntry.Value, betterRoute) Then
                        ' Example with the Initialize data: Train001 and Train003 get A-B-D-E and
                        ' Train002 gets E-D-B-A. Each route avoids C, whose warning level adds 2.5
                        ' to any hop into it.
                        UpdateTrainRoute(trainId, betterRoute)
                    End If
                End If
            Next
        End Sub

        ' 检查两个路线是否相同
        Private Function RoutesAreEqual(firstRoute As List(Of String), secondRoute As List(Of String)) As Boolean
            ' Two routes are equal only if they have the same length and the same station at every
            ' index; both lists must be non-null.
            If firstRoute.Count <> secondRoute.Count Then
                Return False
            End If

            For i As Integer = 0 To firstRoute.Count - 1
                If firstRoute(i) <> secondRoute(i) Then
                    Return False
                End If
            Next

            Return True
        End Function

        ' 获取路线改变历史
        Public Function GetRouteChangeHistory() As List(Of String)
            Return New List(Of String)(routeChangeHistory)
        End Function

        ' 清除路线改变历史
        Public Sub ClearRouteChangeHistory()
            routeChangeHistory.Clear()
        End Sub

        ' 验证路线是否可行
        Public Function ValidateRoute(trainId As String, route As List(Of String)) As Boolean
            ' Each consecutive pair must be linked in GetConnections, and nothing else is checked.
            ' A one-station route passes even if its station is unknown. All three routes from
            ' Initialize pass.
            If route Is Nothing OrElse route.Count = 0 Then
                Return False
            End If

            For i As Integer = 0 To route.Count - 2
                Dim fromStation As String = route(i)
                Dim toStation As String = route(i + 1)

                ' 检查相邻站点是否有连接
                If Not GetConnections(fromStation).Contains(toStation) Then
                    Return False
                End If
            Next

            Return True
        End Function

        ' 获取列车速度调整
        Public Function GetSpeedAdjustment(trainId As String) As Double
            ' Throws KeyNotFoundException for a train with no position, or when its station is
            ' missing from trackConditions.
            Return GetStationSpeedFactor(currentTrainPositions(trainId))
        End Function

        ' 站点的速度系数
        Private Function GetStationSpeedFactor(position As String) As Double
            Dim condition As Integer = trackConditions(position)

            ' 基于轨道状况调整速度
            Select Case condition
                Case 0 ' 良好轨道
                    Return 1.0 ' 正常速度
                Case 1 ' 警告轨道
                    Return 0.7 ' 速度降低30%
                Case 2 ' 危险轨道
                    Return 0.4 ' 速度降低60%
                Case Else
                    Return 0.5 ' 默认值
            End Select
        End Function

        ' 获取位于某站的列车
        Public Function GetTrainsAtStation(station As String) As List(Of String)
            Dim trains As New List(Of String)

            For Each entry In currentTrainPositions
                If entry.Value = station Then
                    trains.Add(entry.Key)
                End If
            Next

            Return trains
        End Function

        ' 计算系统效率
        Public Function CalculateSystemEfficiency() As Double
            ' A train counts as on route when its station is on its own route.
            ' GetOriginalPlannedPosition returns the current station in that case, so position =
            ' plannedPosition holds for exactly those trains.
            Dim totalTrains As Integer = currentTrainPositions.Count
            If totalTrains = 0 Then Return 100.0 ' 如果没有列车，效率为100%

            Dim onRouteCount As Integer = 0 ' 在计划路线上的列车数
            Dim offRouteCount As Integer = 0 ' 偏离路线的列车数

            For Each entry In currentTrainPositions
                Dim trainId As String = entry.Key
                Dim position As String = entry.Value

                ' 检查列车是否在其原计划的位置
                Dim plannedPosition As String = GetOriginalPlannedPosition(trainId)
                If position = plannedPosition Then
                    onRouteCount += 1
                Else
                    offRouteCount += 1
                End If
            Next

            ' 计算效率：正常列车百分比减去偏离路线列车的惩罚
            Dim onRouteRatio As Double = (onRouteCount / totalTrains) * 100
            ' Example: with 3 trains, 2 on route and 1 off, the ratio is 66.67 and the penalty
            ' 2.5, giving 64.17. With all 3 off it is 0 - 7.5, which is clamped to 0.
            Dim deviationPenalty As Double = offRouteCount * 2.5 ' 每辆偏离的列车降低效率

            Return Math.Max(0, onRouteRatio - deviationPenalty)
        End Function

        ' 获取列车的原计划位置
        Private Function GetOriginalPlannedPosition(trainId As String) As String
            ' A train on its stored route is where its plan has it; otherwise the plan has it at
            ' the route's first station.
            Dim route As List(Of String) = trainRoutes(trainId)
            ' An empty route gives Nothing, which no station name equals. A train with no route
            ' entry makes the lookup throw.
            Return If(route.Contains(currentTrainPositions(trainId)), currentTrainPositions(trainId), route.FirstOrDefault())
        End Function

        ' 根据路线状况建议维护
        Public Function GetMaintenanceRecommendations() As List(Of String)
            ' Levels other than 1 and 2, including 0 and any out-of-range value, add no
            ' recommendation.
            Dim recommendations As New List(Of String)

            For Each condition In trackConditions
                Select Case condition.Value
                    Case 1 ' 警告状态
                        recommendations.Add($"Maintenance recommended for track {condition.Key}")
                    Case 2 ' 危险状态
                        recommendations.Add($"Immediate maintenance required for track {condition.Key}")
                End Select
            Next

            Return recommendations
        End Function

        ' 模拟高级系统运行
        Public Sub RunSimulation(steps As Integer)
            ' Each step moves every train one station, then reroutes trains that now share a
            ' station, so a rerouted path starts at the station reached that step. Example with
            ' the Initialize data: step 2 puts Train001 (3) and Train002 (5) at C. Train002 gets
            ' route C-A and reaches A on step 3. A steps value of 0 or less does nothing.
            For stepIndex As Integer = 1 To steps
                ' 模拟时间推进
                UpdateTrainPositions()

                ' 检查并解决冲突
                ResolveConflicts()

                ' 每10个时间单位随机更改一些轨道条件（模拟事件）
                If stepIndex Mod 10 = 0 Then
                    Dim rng As New Random()
                    Dim stations As String() = {"A", "B", "C", "D", "E"}
                    Dim station As String = stations(rng.Next(stations.Length))
                    Dim condition As Integer = rng.Next(3) ' 0-2的随机条件
                    ' Assigning through the indexer adds any of these five stations if it is
                    ' missing, unlike UpdateTrackConditions, which only changes known ones.
                    trackConditions(station) = condition
                End If
            Next
        End Sub

        ' 以XML格式导出系统数据
        Public Function ExportToXml() As String
            ' Only the status, last update time, routes and conditions are written. Positions,
            ' priorities and history are left out, so ImportFromXml cannot restore them.
            Dim xml As New System.Text.StringBuilder()

            xml.AppendLine("<SmartTrainManager>")
            xml.AppendLine($"  <SystemStatus>{systemStatus}</SystemStatus>")
            xml.AppendLine($"  <LastUpdate>{lastUpdateTime.ToString("yyyy-MM-dd HH:mm:ss")}</LastUpdate>")

            xml.AppendLine("  <TrainRoutes>")
            For Each route As KeyValuePair(Of String, List(Of String)) In trainRoutes
                ' A route is written as its stations joined by commas, such as A,C,E for Train003,
                ' and ImportFromXml splits it back.
                xml.AppendLine($"    <Train id=""{route.Key}"">{String.Join(",", route.Value)}</Train>")
            Next
            xml.AppendLine("  </TrainRoutes>")

            xml.AppendLine("  <TrackConditions>")
            For Each condition As KeyValuePair(Of String, Integer) In trackConditions
                xml.AppendLine($"    <Track id=""{condition.Key}"">{condition.Value}</Track>")
            Next
            xml.AppendLine("  </TrackConditions>")

            xml.AppendLine("</SmartTrainManager>")

            Return xml.ToString()
        End Function

        ' 从XML格式导入系统数据
        Public Sub ImportFromXml(xmlData As String)
            ' Reads what ExportToXml writes: each Train sets that train's comma-joined route and
            ' each Track that station's condition.
            Dim document As XDocument = XDocument.Parse(xmlData)
            For Each train As XElement In document.Descendants("Train")
                ' Entries are assigned by key, so a named train or station is added or
                ' overwritten, while ones absent from the XML stay as they were.
                ' RemoveEmptyEntries turns an empty element into an empty route rather than a
                ' route of one empty name. A train new to this object gets no position or priority
                ' here.
                trainRoutes(CStr(train.Attribute("id"))) = train.Value.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries).ToList()
            Next
            For Each track As XElement In document.Descendants("Track")
                ' CInt throws on text that isn't a number. Train and Track entries read before
                ' that point stay applied.
                trackConditions(CStr(track.Attribute("id"))) = CInt(track.Value)
            Next
            systemStatus = "Data Imported"
            routeChangeHistory.Add($"{DateTime.Now}: System data imported from XML")
        End Sub

        ' 获取系统统计信息
        Public Function GetSystemStatistics() As Dictionary(Of String, Object)
            Dim stats As New Dictionary(Of String, Object)

            ' Values are boxed as Object. TotalTrains counts positioned trains, not routes.
            stats.Add("TotalTrains", currentTrainPositions.Count)
            stats.Add("ActiveConflicts", DetectConflicts().Count)
            stats.Add("SystemEfficiency", CalculateSystemEfficiency())
            stats.Add("TotalRouteChanges", routeChangeHistory.Count)

            Return stats
        End Function

        ' 检查系统健康状态
        Public Function CheckSystemHealth() As List(Of String)
            Dim issues As New List(Of String)

            ' 检查所有列车路线是否有效
            For Each route In trainRoutes
                ' Goes through ValidateRoute, so only adjacency is checked.
                If Not ValidateRoute(route.Key, route.Value) Then
                    issues.Add($"Invalid route for train {route.Key}")
                End If
            Next

            ' 检查是否有列车在危险轨道上
            For Each position In currentTrainPositions
                ' The ContainsKey test keeps a station absent from trackConditions from throwing;
                ' such a station is simply not reported.
                If trackConditions.ContainsKey(position.Value) AndAlso trackConditions(position.Value) = 2 Then
                    issues.Add($"Train {position.Key} at critical track segment {position.Value}")
                End If
            Next

            ' 检查系统更新时间
            If DateTime.Now.Subtract(lastUpdateTime).TotalMinutes > 5 Then
                ' lastUpdateTime only moves in Initialize and UpdateTrainPositions, so this fires
                ' once five minutes pass without either.
                issues.Add("System update time exceeded 5 minutes")
            End If

            Return issues
        End Function

        ' 高级路线优化（考虑列车优先级）
        Public Sub OptimizeRoutesByPriority()
            ' OrderBy is stable, so trains with the same priority keep their key order.
            ' FindOptimalRoute ignores other trains, so this order only decides the order of the
            ' history entries. Each train listed here needs a route and a position, or the lookups
            ' throw.
            Dim orderedTrains As List(Of String) = trainPriorities.Keys.OrderBy(Function(trainKey) trainPriorities(trainKey)).ToList()

            For Each trainId In orderedTrains
                ' A train with an empty route passes Nothing as the destination. No station equals
                ' it, so an empty list comes back and the route is left alone.
                Dim betterRoute As List(Of String) = FindOptimalRoute(trainId, trainRoutes(trainId).LastOrDefault())
                If betterRoute.Count > 0 AndAlso Not RoutesAreEqual(trainRoutes(trainId), betterRoute) Then
                    UpdateTrainRoute(trainId, betterRoute)
                End If
            Next
        End Sub

        ' 生成列车运行报告
        Public Function GetTrainReport(trainId As String) As Dictionary(Of String, Object)
            ' An unknown train yields an empty dictionary. A train with a route must also have a
            ' position, a priority and a station with a known condition, or a lookup throws.
            Dim report As New Dictionary(Of String, Object)

            If trainRoutes.ContainsKey(trainId) Then
                report.Add("Route", String.Join(" -> ", trainRoutes(trainId)))
                report.Add("CurrentPosition", currentTrainPositions(trainId))
                report.Add("Priority", trainPriorities(trainId))
                report.Add("SpeedAdjustment", GetSpeedAdjustment(trainId))
                report.Add("RouteValid", ValidateRoute(trainId, trainRoutes(trainId)))
            End If

            Return report
        End Function

        ' 计算平均路线成本
        Public Function CalculateAverageRouteCost() As Double
            ' Unlike CalculateRouteCost, each hop here adds 1 plus 0.5 per condition level of the
            ' station entered. With the Initialize data, Train001 costs 4.5, Train002 4.5 and
            ' Train003 2.5, so the average is 11.5 / 3 ≈ 3.83.
            Dim totalCost As Double = 0
            Dim routeCount As Integer = 0

            For Each routeEntry In trainRoutes
                Dim stationCount As Integer = routeEntry.Value.Count
                If stationCount > 1 Then
                    Dim routeCost As Double = 0
                    For i As Integer = 0 To stationCount - 2
                        Dim toStation As String = routeEntry.Value(i + 1)
                        routeCost += (1 + trackConditions(toStation) * 0.5)
                    Next
                    totalCost += routeCost ' 累加考虑轨道条件后的路线成本
                    routeCount += 1
                End If
            Next

            ' Routes of one station or none are left out of both the sum and the count. If no
            ' route remains the result is 0.
            Return If(routeCount > 0, totalCost / routeCount, 0.0)
        End Function

        ' 执行高级路由优化
        Public Function OptimizeRouteByHillClimbing(trainId As String, Optional maxIterations As Integer = 100) As List(Of String)
            ' Tries up to maxIterations swaps within about five seconds. It returns the first
            ' candidate that passes ValidateRoute and costs less than anything before it, or else
            ' a copy of the stored route. trainRoutes is not changed. An unknown train throws
            ' KeyNotFoundException.
            Dim watch As New Stopwatch()
            watch.Start()

            Dim currentRoute As New List(Of String)(trainRoutes(trainId))
            Dim bestRoute As New List(Of String)(currentRoute)
            Dim bestCost As Double = CalculateRouteCost(currentRoute)
            Dim iteration As Integer = 0

            While iteration < maxIterations AndAlso watch.ElapsedMilliseconds < 5000 ' 5秒超时
                ' currentRoute is never replaced, so each candidate is one swap away from the
                ' stored route, not from the best so far.
                Dim candidateRoute As List(Of String) = PerturbRoute(currentRoute)
                ' An invalid candidate can't win.
                Dim candidateCost As Double = If(ValidateRoute(trainId, candidateRoute), CalculateRouteCost(candidateRoute), Double.MaxValue)

                ' Example: Train001's A-B-C-D-E costs 6.5. Swapping B and C gives A-C-B-D-E, which
                ' is valid and also costs 6.5. Swapping C and D gives A-B-D-C-E at 6.5 as well.
                ' Swapping B and D gives A-D-C-B-E, where A-D isn't linked, so it costs
                ' Double.MaxValue. No swap wins, and the stored route comes back.
                If candidateCost < bestCost Then
                    bestRoute = New List(Of String)(candidateRoute)
                    bestCost = candidateCost
                End If

                iteration += 1
            End While

            watch.Stop()
            Return bestRoute
        End Function

        ' 为登山优化扰动List
        Private Function PerturbRoute(route As List(Of String)) As List(Of String)
            ' Each call makes a new Random seeded from a fresh Guid's hash. rng.Next(1, Count - 1)
            ' yields indices 1 to Count - 2, so the first and last stations never move.
            Dim perturbed As New List(Of String)(route)
            Dim rng As New Random(Guid.NewGuid().GetHashCode())

            ' Two inner stations are needed for a swap; a shorter route comes back unchanged.
            If perturbed.Count > 3 Then
                Dim firstIndex As Integer = rng.Next(1, perturbed.Count - 1)
                Dim secondIndex As Integer = rng.Next(1, perturbed.Count - 1)
                ' Redraws until the two indices differ. With four stations there are only two
                ' inner indices, so it ends as soon as the other one comes up.
                While secondIndex = firstIndex
                    secondIndex = rng.Next(1, perturbed.Count - 1)
                End While

                Dim temp As String = perturbed(firstIndex)
                perturbed(firstIndex) = perturbed(secondIndex)
                perturbed(secondIndex) = temp
            End If

            Return perturbed
        End Function

        ' 处理紧急情况
        Public Sub HandleEmergency()
            ' Trains are grouped by priority. In each group of two or more, every train except the
            ' first by TrainID is logged as delayed by 2.5 minutes per priority point; two trains
            ' at priority 3, for example, log one "by 7.5 minutes" entry. Routes and positions
            ' don't change. With Initialize's three distinct priorities nothing is logged.
            Dim conflictGroups As New Dictionary(Of String, List(Of String))()

            ' 按优先级对列车进行分组
            Dim priorityGroups As Dictionary(Of String, List(Of String)) = GroupTrainsByPriority()

            For Each group As KeyValuePair(Of String, List(Of String)) In priorityGroups
                If group.Value.Count > 1 Then
                    conflictGroups(group.Key) = New List(Of String)(group.Value)
                End If
            Next

            ' 处理每个优先级组
            For Each group As KeyValuePair(Of String, List(Of String)) In conflictGroups
                Dim adjustments As List(Of PriorityAdjustment) = GeneratePriorityAdjustments(group.Value)
                For Each adjustment As PriorityAdjustment In adjustments
                    routeChangeHistory.Add($"{DateTime.Now}: Delay {adjustment.TrainID} by {adjustment.ParameterValue} minutes")
                Next
            Next
        End Sub

        ' 按优先级分组列车
        Private Function GroupTrainsByPriority() As Dictionary(Of String, List(Of String))
            ' Keys are the priority as text, so each distinct value forms one group. Only
            ' positioned trains appear, because GetTrainStates walks currentTrainPositions.
            Dim groups As New Dictionary(Of String, List(Of String))()
            Dim groupKey As String = Nothing

            For Each train As TrainState In GetTrainStates()
                groupKey = CStr(train.Priority)
                If Not groups.ContainsKey(groupKey) Then
                    groups(groupKey) = New List(Of String)()
                End If
                groups(groupKey).Add(train.TrainID)
            Next

            Return groups
        End Function

        ' 生成优先级调整
        Private Function GeneratePriorityAdjustments(trains As List(Of String)) As List(Of PriorityAdjustment)
            Dim adjustments As New List(Of PriorityAdjustment)()
            ' Rebuilds the states and keeps the group's trains in TrainID order. The loop starts
            ' at 1, so the first train in that order is never delayed.
            Dim trainInfos As List(Of TrainState) = GetTrainStates().Where(Function(state) trains.Contains(state.TrainID)).OrderBy(Function(state) state.TrainID).ToList()

            For i As Integer = 1 To trainInfos.Count - 1
                Dim adjustment As New PriorityAdjustment() With {
                    .TrainID = trainInfos(i).TrainID,
                    .ActionType = AdjustmentActionType.Delay, ' 模拟操作
                    .ParameterValue = trainInfos(i).Priority * 2.5
                }
                adjustments.Add(adjustment)
            Next

            Return adjustments
        End Function

        ' 由各字典生成每列列车的运行状态
        Private Function GetTrainStates() As List(Of TrainState)
            ' One state per positioned train, computed fresh from the dictionaries. Each train
            ' needs a route and a priority, and its station needs a condition, or a lookup throws.
            ' Every train gets the same load, GetSampleLoad for the current time.
            Dim states As New List(Of TrainState)

            For Each entry In currentTrainPositions
                Dim route As List(Of String) = trainRoutes(entry.Key)
                Dim index As Integer = route.IndexOf(entry.Value)
                ' The next station is the following route entry. At the route's end it is the
                ' current station; off the route (IndexOf -1) it is the route's first station.
                Dim nextStation As String = If(index < route.Count - 1, route(index + 1), entry.Value)
                ' Stations of every other train, duplicates kept.
                Dim others As List(Of String) = currentTrainPositions.Where(Function(other) other.Key <> entry.Key).Select(Function(other) other.Value).ToList()

                ' 1000 per station along the route up to the first one where another train stands.
                Dim distance As Double = If(others.Contains(entry.Value), 0, Double.MaxValue)
                For ahead As Integer = index + 1 To route.Count - 1
                    If distance <> Double.MaxValue Then Exit For
                    ' Example with the Initialize data: Train001 and Train003 share A, so both get
                    ' 0. Train002 at E on E-D-C-B-A first meets others at A, four stations on, so
                    ' it gets 4000. With no train ahead the value stays Double.MaxValue.
                    If others.Contains(route(ahead)) Then distance = 1000 * (ahead - index)
                Next

                ' CurrentSpeed scales 120 by the current station's factor and RecommendedSpeed by
                ' the next station's. Train003 at A heading for C, a warning station, gets 120 and
                ' 84, which EvaluateSafetyProtocol turns into a ReduceSpeed of 36.
                states.Add(New TrainState() With {
                    .TrainID = entry.Key,
                    .Priority = trainPriorities(entry.Key),
                    .MaxSpeed = 120,
                    .CurrentSpeed = 120 * GetSpeedAdjustment(entry.Key),
                    .RecommendedSpeed = 120 * GetStationSpeedFactor(nextStation),
                    .DistanceToNextTrain = distance,
                    .SafeDistance = 1000,
                    .TrackCondition = trackConditions(entry.Value),
                    .CurrentLoad = GetSampleLoad(DateTime.Now)
                })
            Next

            Return states
        End Function

        ' 预测维护需求
        Public Function PredictMaintenanceNeeds(daysAhead As Integer) As List(Of MaintenanceSchedule)
            ' Schedules each station a number of days out that shrinks as its risk grows, and
            ' returns only those due within daysAhead. Example: a level-1 station with no trains
            ' has risk 0.65, so 30 - 16.25 = 13.75 rounds to 14 days, with High priority and 4.6
            ' hours. A level-0 station with no trains has risk 0.4, giving 20 days, Normal
            ' priority and 3.6 hours.
            Dim schedules As New List(Of MaintenanceSchedule)
            Dim baseDate As DateTime = DateTime.Now

            For Each segmentId As String In trackConditions.Keys
                Dim risk As Double = CalculateMaintenanceRisk(segmentId)
                ' Risk is capped at 1, so the interval is never shorter than 30 - 25 = 5 days.
                ' CInt rounds to the nearest whole number, with halves going to the even one.
                Dim intervalDays As Integer = Math.Max(1, CInt(30 - (risk * 25))) ' 越高的风险，维护间隔越短

                Dim schedule As New MaintenanceSchedule() With {
                    .SegmentID = segmentId,
                    .ScheduledDate = baseDate.AddDays(intervalDays),
                    .Priority = If(risk > 0.7, MaintenancePriority.Critical, If(risk > 0.4, MaintenancePriority.High, MaintenancePriority.Normal)),
                    .EstimatedDuration = TimeSpan.FromHours(2 + (risk * 4)) ' 越高风险，维护时间越长
                }
                If intervalDays <= daysAhead Then schedules.Add(schedule)
            Next

            ' Sorted by the enum's numeric value, ascending, so Normal comes before High and High
            ' before Critical.
            Return schedules.OrderBy(Function(item) item.Priority).ToList()
        End Function

        ' 计算维护风险
        Private Function CalculateMaintenanceRisk(segmentId As String) As Double
            ' Risk = 0.1 + 0.1 per train now at the station + 0.25 per condition level + 0.3,
            ' capped at 1. A level-2 station holding two trains gives 0.1 + 0.2 + 0.5 + 0.3 = 1.1,
            ' capped to 1.0, which PredictMaintenanceNeeds marks Critical at 5 days.
            Dim baseRisk As Double = 0.1
            Dim loadFactor As Double = GetTrainsAtStation(segmentId).Count * 0.1
            Dim conditionFactor As Double = trackConditions(segmentId) * 0.25
            Dim ageFactor As Double = 0.3

            Return Math.Min(1.0, baseRisk + loadFactor + conditionFactor + ageFactor)
        End Function

        ' 动态调整重新路由
        Public Sub RerouteDynamically()
            ' Stations are ranked by how many minute-by-minute conflicts PredictConflicts shows
            ' over ten minutes, most first, and trains are sent around each in turn. A route whose
            ' hotspot is its final station is skipped, because FindShortestPath cannot reach a
            ' destination it must avoid.
            Dim conflictPatterns As Dictionary(Of String, Integer) = IdentifyConflictPatterns()
            Dim hotspots As List(Of String) = conflictPatterns.OrderByDescending(Function(pattern) pattern.Value).Select(Function(pattern) pattern.Key).ToList()

            For Each segment As String In hotspots
                ' A train whose route passes the hotspot after its current station and before its
                ' last one is sent around it. ToList lets trainRoutes be updated inside the loop.
                For Each trainId As String In trainRoutes.Keys.ToList()
                    Dim route As List(Of String) = trainRoutes(trainId)
                    Dim index As Integer = route.IndexOf(segment)
                    ' Example with the Initialize data: E ranks first but is the end of its route
                    ' or already behind each train. C then sends Train001 and Train003 via A-B-D-E
                    ' and Train002 via E-D-B-A.
                    If index > route.IndexOf(currentTrainPositions(trainId)) AndAlso index < route.Count - 1 Then
                        Dim alternativeRoute As List(Of String) = FindAlternativeRoute(trainId, segment)
                        If alternativeRoute.Count > 0 Then
                            UpdateTrainRoute(trainId, alternativeRoute)
                        End If
                    End If
                Next
            Next
        End Sub

        ' 识别冲突模式
        Private Function IdentifyConflictPatterns() As Dictionary(Of String, Integer)
            ' With the Initialize data this comes to C: 1 (minute 2) and E: 7 (minutes 4 to 10).
            Dim patterns As New Dictionary(Of String, Integer)()
            Dim segments As List(Of String) = Nothing

            For Each conflict As String In PredictConflicts(10)
                ' The station follows the message prefix, as ResolveConflicts reads its own.
                segments = New List(Of String) From {conflict.Replace("Predicted conflict at ", "").Split(" "c)(0)}
                For Each segment As String In segments
                    If patterns.ContainsKey(segment) Then
                        patterns(segment) += 1
                    Else
                        patterns(segment) = 1
                    End If
                Next
            Next

            Return patterns
        End Function

        ' 预测列车延误
        Public Function PredictTrainDelay(trainId As String, hoursAhead As Integer) As DelayPrediction
            ' 用过去7天每小时的样本记录训练延误模型
            Dim route As List(Of String) = trainRoutes(trainId)
            ' Builds 168 sample records and fits LinearRegressionModel to them. It then predicts
            ' for the train's current station at hoursAhead from now; ConfidenceLevel is the fit's
            ' R squared. A train with no route or position makes the lookups throw, and an empty
            ' route makes the Mod below divide by zero.
            Dim historicalData As New List(Of DelayRecord)
            Dim startTime As DateTime = DateTime.Now.Date.AddDays(-7)
            Dim totalDelay As Double = 0
            For hourOffset As Integer = 0 To 7 * 24 - 1
                ' Samples cycle through the route's stations by hour. Each record's
                ' HistoricalAverageDelay is the mean of the delays before it (0 for the first), so
                ' the order of the records matters.
                Dim record As DelayRecord = CreateDelayRecord(route(hourOffset Mod route.Count), startTime.AddHours(hourOffset), If(hourOffset > 0, totalDelay / hourOffset, 0))
                totalDelay += record.DelayMinutes
                historicalData.Add(record)
            Next
            ' Training rows and the query row both pass through ConvertTrainingData, so they share
            ' feature order and scaling.
            Dim trainingData As List(Of Double()) = ConvertTrainingData(historicalData)
            Dim targets As Double() = historicalData.Select(Function(record) record.DelayMinutes).ToArray()
            Dim model As New LinearRegressionModel()
            ' Targets are an exact linear function of the scaled features, 1 + 12 × (condition /
            ' 2) + 5 × (load / 100), so the fit can reproduce them closely.
            model.Train(trainingData, targets)

            Dim averageDelay As Double = targets.Average()
            ' The query record's history value is the mean of all 168 sample delays.
            Dim features As Double() = ConvertTrainingData(New List(Of DelayRecord) From {CreateDelayRecord(currentTrainPositions(trainId), DateTime.Now.AddHours(hoursAhead), averageDelay)})(0)
            Dim predictedDelay As Double = model.Predict(features)
            Dim confidence As Double = model.GetPredictionConfidence(features)

            Return New DelayPrediction() With {
                .TrainID = trainId,
                .PredictedDelayMinutes = predictedDelay,
                .ConfidenceLevel = confidence,
                .PredictionTimestamp = DateTime.Now,
                .ValidUntil = DateTime.Now.AddHours(hoursAhead)
            }
        End Function

        ' 生成一条延误样本记录：轨道状况越差、负载越高，延误越长
        Private Function CreateDelayRecord(station As String, time As DateTime, averageDelay As Double) As DelayRecord
            ' Example: a level-1 station at a weekday 8:00 load of about 70 gives 1 + 6 + 3.5 =
            ' 10.5 minutes. WeatherCondition is always 0 here.
            Dim load As Double = GetSampleLoad(time)
            Return New DelayRecord() With {
                .HourOfDay = time.Hour,
                .DayOfWeek = CInt(time.DayOfWeek),
                .WeatherCondition = 0,
                .TrackCondition = trackConditions(station),
                .TrainLoad = load,
                .HistoricalAverageDelay = averageDelay,
                .DelayMinutes = 1 + trackConditions(station) * 6 + load * 0.05
            }
        End Function

        ' 转换训练数据为数值数组
        Private Function ConvertTrainingData(records As List(Of DelayRecord)) As List(Of Double())
            ' Each field is scaled to roughly 0-1: hour /24, weekday /7, weather /5, condition /2,
            ' load /100, average delay /60. The model's coefficients follow this array order.
            Dim result As New List(Of Double())

            For Each record As DelayRecord In records
                Dim features As Double() = New Double() {
                    record.HourOfDay / 24.0,
                    record.DayOfWeek / 7.0,
                    record.WeatherCondition / 5.0,
                    record.TrackCondition / 2.0,
                    record.TrainLoad / 100.0,
                    record.HistoricalAverageDelay / 60.0
                }
                result.Add(features)
            Next

            Return result
        End Function

        ' 模拟优化路线
        Public Function OptimizeTrafficFlow() As FlowOptimizationResult
            ' OptimizationTime covers only IdentifyBottlenecks, and TotalTrainsOptimized is the
            ' number of positioned trains.
            Dim startTime As DateTime = DateTime.Now
            Dim bottlenecks As List(Of Bottleneck) = IdentifyBottlenecks()

            ' 模拟优化结果
            Dim result As New FlowOptimizationResult() With {
                .OptimizationTime = DateTime.Now.Subtract(startTime),
                .TotalTrainsOptimized = currentTrainPositions.Count,
                .IdentifiedBottlenecks = bottlenecks
            }

            Return result
        End Function

        ' 识别瓶颈
        Private Function IdentifyBottlenecks() As List(Of Bottleneck)
            Dim bottlenecks As New List(Of Bottleneck)

            For Each segment As String In trackConditions.Keys
                ' The load is the trains whose route, from their current station on, passes the
                ' station; its capacity is its number of connections.
                Dim load As Integer = trainRoutes.Where(Function(route) route.Value.Skip(Math.Max(0, route.Value.IndexOf(currentTrainPositions(route.Key)))).Contains(segment)).Count()
                ' Example with the Initialize data: A and E each lie ahead of all three trains but
                ' have only two links, so both are bottlenecks with severity 3 / 2 = 1.5. B, C and
                ' D stay within capacity. A train off its route counts its whole route, and every
                ' train with a route needs a position.
                Dim capacity As Integer = GetConnections(segment).Count
                If load > capacity Then
                    bottlenecks.Add(New Bottleneck() With {.SegmentID = segment, .CurrentLoad = load, .Capacity = capacity, .Severity = load / capacity})
                End If
            Next

            Return bottlenecks
        End Function

        ' 生成时序预测
        Public Function ForecastLoad(historyLength As Integer) As List(Of LoadForecast)
            ' Trains an autoregressive model on 744 hourly samples (31 days ending today, scaled
            ' to 0-1). Each sample is a window of historyLength values plus the value after them.
            ' The model then rolls forward 24 hours from the current hour. historyLength must stay
            ' below 744, or there are no windows and training fails.
            Dim historicalLoad As Double() = GetHistoricalLoadData()
            Dim normalizedLoad As Double() = historicalLoad.Select(Function(load) load / 100).ToArray()
            ' Each sample is historyLength values followed by the value that came next.
            Dim trainingSet As List(Of Double()) = Enumerable.Range(0, normalizedLoad.Length - historyLength).Select(Function(start) normalizedLoad.Skip(start).Take(historyLength + 1).ToArray()).ToList()
            Dim model As New AutoregressiveModel()
            model.Train(trainingSet, epochs:=100, learningRate:=0.01)

            ' 使用训练数据预测未来时间点
            Dim forecasts As New List(Of LoadForecast)()

            ' Index 720 + hour is today's sample for the current hour, so the seed is the
            ' historyLength samples ending there. Example at 14:00 with historyLength 3: Skip(732)
            ' takes today's 12:00, 13:00 and 14:00 samples.
            Dim predictedValues As Double() = model.PredictSequence(normalizedLoad.Skip(30 * 24 + DateTime.Now.Hour + 1 - historyLength).Take(historyLength).ToArray(), 24)

            For i As Integer = 0 To predictedValues.Length - 1
                Dim forecast As New LoadForecast() With {
                    .TimeSlot = DateTime.Now.AddHours(i + 1),
                    .PredictedLoad = CInt(predictedValues(i) * 100) ' 假设原始值在0-1之间
                }
                ' PredictSequence keeps each value within 0-1, so PredictedLoad lies between 0 and
                ' 100. TimeSlot i + 1 hours from now matches the i-th step.
                forecasts.Add(forecast)
            Next

            Return forecasts
        End Function

        ' 获取历史载入数据
        Private Function GetHistoricalLoadData() As Double()
            ' 返回示例数据作为演示
            Dim loads As New List(Of Double)()
            ' Day offsets 0 to 30 cover 31 days, from thirty days ago through today, at 24 samples
            ' a day starting at each date's midnight.
            Dim startDate As DateTime = DateTime.Now.AddDays(-30)

            For dayOffset As Integer = 0 To 30
                Dim currentDate As DateTime = startDate.AddDays(dayOffset)
                For hour As Integer = 0 To 23
                    ' Assigning the Double from GetSampleLoad to an Integer rounds it to a whole
                    ' number.
                    Dim load As Integer = GetSampleLoad(currentDate.Date.AddHours(hour))
                    loads.Add(load)
                Next
            Next

            Return loads.ToArray()
        End Function

        ' 示例负载（0-100）：早晚高峰高于夜间，周末较低
        Private Function GetSampleLoad(time As DateTime) As Double
            ' About 20 at night, peaks of about 70 at 8:00 and 65 at 18:00; weekends carry 60%.
            Dim load As Double = 20 + 50 * Math.Exp(-((time.Hour - 8) ^ 2) / 4) + 45 * Math.Exp(-((time.Hour - 18) ^ 2) / 4)
            ' Example: a weekday at 8:00 gives 20 + 50 + a negligible evening term ≈ 70, and the
            ' same hour on Saturday about 42. A weekday at 10:00 gives 20 + 50·e⁻¹ + 45·e⁻⁴ ≈
            ' 39.2.
            If time.DayOfWeek = DayOfWeek.Saturday OrElse time.DayOfWeek = DayOfWeek.Sunday Then load *= 0.6
            Return Math.Min(100, load)
        End Function

        ' 模拟紧急协调
        Public Function CoordinateEmergency(emergencyType As EmergencyCategory, location As String) As EmergencyResponsePlan
            Dim plan As New EmergencyResponsePlan()
            plan.EmergencyType = emergencyType
            plan.ActivationTime = DateTime.Now

            ' 位于该站或其路线稍后经过该站的列车
            Dim affectedTrains As List(Of String) = currentTrainPositions.Keys.Where(Function(trainId) currentTrainPositions(trainId) = location OrElse trainRoutes(trainId).IndexOf(location) > trainRoutes(trainId).IndexOf(currentTrainPositions(trainId))).ToList()
            ' A train counts when its route reaches location later than its current station. A
            ' train off its route (IndexOf -1) counts for any station on that route. Example with
            ' the Initialize data: location C affects all three trains.
            plan.AffectedTrains = affectedTrains

            Dim evacuationRoutes As List(Of EvacuationRoute) = GenerateEvacuationRoutes(location)
            plan.EvacuationRoutes = evacuationRoutes

            Return plan
        End Function

        ' 生成疏散路由
        Private Function GenerateEvacuationRoutes(origin As String) As List(Of EvacuationRoute)
            ' Destinations come in trackConditions order. Each gets the fewest-stations path from
            ' FindShortestPath and an estimate of one minute per CalculateRouteCost unit.
            ' Unreachable ones are dropped.
            Dim routes As New List(Of EvacuationRoute)
            ' The safe zones are the other stations in good condition.
            Dim safeZones As List(Of String) = trackConditions.Where(Function(condition) condition.Value = 0 AndAlso condition.Key <> origin).Select(Function(condition) condition.Key).ToList()
            Dim routePath As List(Of String) = Nothing

            For Each destination As String In safeZones
                ' Fewest stations is not least cost. From A to E this returns A-C-E at 4.5
                ' minutes, although A-B-D-E would cost 3. Passing Nothing avoids no station.
                routePath = FindShortestPath(origin, destination, Nothing)
                If routePath.Count > 0 Then
                    Dim route As New EvacuationRoute() With {
                        .Destination = destination,
                        .Path = routePath,
                        .EstimatedTime = TimeSpan.FromMinutes(CalculateRouteCost(routePath))
                    }
                    routes.Add(route)
                End If
            Next

            ' OrderBy is stable, so equal estimates keep their destination order.
            Return routes.OrderBy(Function(item) item.EstimatedTime).ToList()
        End Function

        ' 模拟安全协议
        Private Function EvaluateSafetyProtocol(trainState As TrainState) As Object
            ' Only the first matching check sets the action: overspeed, then spacing below
            ' SafeDistance, then a critical station. Train001 at the start matches its recommended
            ' speed but shares A with Train003 (distance 0), so it gets ApplyBrakes.
            Dim action As New SafetyAction()

            If trainState.CurrentSpeed > trainState.RecommendedSpeed Then
                action.ActionType = SafetyActionType.ReduceSpeed
                action.ParameterValue = trainState.CurrentSpeed - trainState.RecommendedSpeed
                action.ActionRequired = True
            ElseIf trainState.DistanceToNextTrain < trainState.SafeDistance Then
                action.ActionType = SafetyActionType.ApplyBrakes
                action.ActionRequired = True
            ElseIf trainState.TrackCondition = 2 Then
                action.ActionType = SafetyActionType.EmergencyStop
                action.ParameterValue = 0
                action.ActionRequired = True
            Else
                action.ActionRequired = False
            End If

            ' Returned as Object, so AssessRealTimeSafety reads ActionRequired through late
            ' binding.
            Return action
        End Function

        ' 模拟实时安全评估
        Public Function AssessRealTimeSafety() As SafetyAssessment
            ' High-risk trains are those above 0.7, highest first. CriticalSegments lists level-2
            ' stations, and OverallRiskScore is the mean risk of all trains, or 0 when there are
            ' none.
            Dim assessment As New SafetyAssessment()
            Dim highRiskTrains As New List(Of TrainRiskAssessment)()
            Dim criticalSegments As New List(Of Object)()
            Dim states As List(Of TrainState) = GetTrainStates()
            Dim risks As List(Of TrainRiskAssessment) = states.Select(Function(state) AssessTrainRisk(state)).ToList()

            highRiskTrains.AddRange(risks.Where(Function(risk) risk.RiskLevel > 0.7).OrderByDescending(Function(risk) risk.RiskLevel))
            criticalSegments.AddRange(trackConditions.Where(Function(condition) condition.Value = 2).Select(Function(condition) condition.Key))
            assessment.HighRiskTrains = highRiskTrains
            assessment.CriticalSegments = criticalSegments
            assessment.Recommendations = states.Select(Function(state) EvaluateSafetyProtocol(state)).Where(Function(action) CBool(action.ActionRequired)).ToList()
            assessment.OverallRiskScore = If(risks.Count > 0, risks.Average(Function(risk) risk.RiskLevel), 0)
            assessment.AssessmentTime = DateTime.Now
            Return assessment
        End Function

        ' 评估单个列车风险
        Private Function AssessTrainRisk(trainState As TrainState) As TrainRiskAssessment
            ' Risk is the mean of three 0-1 factors: speed over MaxSpeed, spacing as 100 /
            ' distance (1 at distance 0, near 0 with no train ahead), and load / 100. Example:
            ' Train001 at a weekday 8:00, at full speed and sharing A, gives (1 + 1 + 0.70) / 3 ≈
            ' 0.90, above the high-risk line. Train002, 4000 from the next train, gets a spacing
            ' factor of 0.025.
            Dim assessment As New TrainRiskAssessment() With {
                .TrainID = trainState.TrainID
            }

            Dim riskFactors As New List(Of Double)()

            ' 速度风险
            riskFactors.Add(Math.Min(1.0, trainState.CurrentSpeed / trainState.MaxSpeed))

            ' 间距风险
            riskFactors.Add(If(trainState.DistanceToNextTrain > 0, Math.Min(1.0, 100.0 / trainState.DistanceToNextTrain), 1.0))

            ' 负载风险
            riskFactors.Add(trainState.CurrentLoad / 100.0)

            assessment.RiskLevel = riskFactors.Average()
            assessment.RiskFactors = riskFactors
            assessment.Timestamp = DateTime.Now

            Return assessment
        End Function

        ' 模拟量子优化
        Public Function RunQuantumOptimization(particleCount As Integer) As QuantumOptimizationResult
            ' Each particle draws one route per pass, and the fittest route drawn is kept. Beta is
            ' fixed per particle, so every pass repeats the same drawing rule. The loop makes 1001
            ' passes. With no particles the result holds Nothing and Double.MinValue.
            Dim particles As List(Of QuantumParticle) = InitializeQuantumParticles(particleCount)
            Dim bestSolution As List(Of String) = Nothing
            Dim bestFitness As Double = Double.MinValue
            Dim iterations As Integer = 1000 ' 迭代次数
            Dim candidates As List(Of List(Of String)) = Nothing
            Dim fitness As Double
            Dim rng As New Random()
            Dim watch As Stopwatch = Stopwatch.StartNew()

            For iteration As Integer = 0 To iterations
                ' 测量：每个中间站在随机数小于 Beta^2 时被经过
                candidates = New List(Of List(Of String))
                For Each particle As QuantumParticle In particles
                    ' trackConditions needs at least two stations, or the Range count is negative
                    ' and throws.
                    candidates.Add(BuildRoute(Enumerable.Range(0, trackConditions.Count - 2).Select(Function(i) rng.NextDouble() < particle.Beta ^ 2).ToList()))
                    particle.Measured = True
                Next

                For Each candidate As List(Of String) In candidates
                    fitness = CalculateRouteFitness(candidate)
                    If fitness > bestFitness Then
                        bestFitness = fitness
                        bestSolution = candidate
                    End If
                Next
            Next

            ' On Initialize's stations the best possible result is A-B-D-E: every link exists and
            ' it costs 3, so its fitness is 1 / 4 = 0.25. A-C-E scores 1 / 5.5 ≈ 0.18.
            Dim result As New QuantumOptimizationResult() With {
                .BestSolution = bestSolution,
                .FitnessScore = bestFitness,
                .OptimizationTime = watch.Elapsed
            }

            Return result
        End Function

        ' 初始化量子粒子群
        Private Function InitializeQuantumParticles(particleCount As Integer) As List(Of QuantumParticle)
            ' Beta = √(1 − Alpha²), so Alpha² + Beta² = 1, and Beta² is the chance of taking each
            ' intermediate station.
            Dim particles As New List(Of QuantumParticle)()
            Dim rng As New Random()

            For i As Integer = 0 To particleCount - 1
                Dim alpha As Double = rng.NextDouble()
                Dim particle As New QuantumParticle() With {
                    .Alpha = alpha,
                    .Beta = Math.Sqrt(1 - alpha ^ 2),
                    .Measured = False
                }
                particles.Add(particle)
            Next

            Return particles
        End Function

        ' 创建不可篡改的操作记录
        Public Function CreateAuditTrail() As List(Of AuditRecord)
            ' Turns each history entry, in order, into a record with IDs counting from 1. A
            ' different earlier entry changes every later Hash. An entry without ": ", or with a
            ' time CDate cannot parse, makes this throw.
            Dim blockchain As New AuditChain() ' 模拟的区块链
            Dim records As New List(Of AuditRecord)()
            ' Each history entry opens with its time, then ": " and the operation.
            Dim operations As IEnumerable(Of AuditOperation) = routeChangeHistory.Select(Function(entry, index) New AuditOperation() With {
                .ID = index + 1,
                .Timestamp = CDate(entry.Substring(0, entry.IndexOf(": "))),
                .Type = entry.Substring(entry.IndexOf(": ") + 2),
                .Operator = "System",
                .Parameters = ""
            })

            For Each operation As AuditOperation In operations
                Dim record As New AuditRecord() With {
                    .OperationID = CStr(operation.ID),
                    .Timestamp = operation.Timestamp,
                    .OperationType = operation.Type,
                    .Parameters = operation.Parameters
                }
                ' Each block is chained to the hash of the block before it.
                Dim block As New AuditBlock() With {
                    .PreviousHash = If(records.Count > 0, records.Last().Hash, ""),
                    .OperationHash = ComputeOperationHash(operation)
                }
                ' The first block combines an empty previous hash with its operation hash.
                block.Hash = block.CalculateHash()
                blockchain.AddBlock(block)
                record.Hash = block.Hash
                records.Add(record)
            Next

            Return records
        End Function

        ' 生成哈希
        Private Function ComputeOperationHash(operation As AuditOperation) As String
            ' Fields are joined without separators, with the timestamp in its default string form.
            ' The 32-byte SHA-256 digest comes back as 44 Base64 characters.
            Using sha As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create()
                Dim rawData As String = $"{operation.ID}{operation.Timestamp}{operation.Operator}{operation.Type}{operation.Parameters}"
                Dim hashBytes As Byte() = sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(rawData))
                Return Convert.ToBase64String(hashBytes)
            End Using
        End Function

        ' 模拟遗传算法
        Public Function RunGeneticOptimization(populationSize As Integer, generations As Integer) As GeneticOptimizationResult
            ' Runs generations + 1 rounds. Each round scores every chromosome, records the round's
            ' average, keeps the best seen so far, and replaces the population with that best plus
            ' populationSize - 1 children. populationSize must be at least 1, or Max over the
            ' empty scores throws.
            Dim population As List(Of Chromosome) = InitializePopulation(populationSize)
            Dim bestChromosome As Chromosome = Nothing
            Dim fitnessHistory As New List(Of Double)()
            Dim fitnessScores As Double() = Nothing
            Dim offspring As List(Of Chromosome) = Nothing
            Dim bestFitness As Double = Double.MinValue
            Dim rng As New Random()

            For generation As Integer = 0 To generations
                fitnessScores = population.Select(Function(chromosome) CalculateRouteFitness(chromosome.Genes.ToList())).ToArray()
                ' 选择优胜者
                Dim generationBest As Chromosome = population(fitnessScores.ToList().IndexOf(fitnessScores.Max()))
                Dim generationBestFitness As Double = fitnessScores.Max()
                If generationBestFitness > bestFitness Then
                    bestFitness = generationBestFitness
                    bestChromosome = generationBest
                End If
                fitnessHistory.Add(fitnessScores.Average())

                ' 锦标赛选择双亲，单点交叉并变异一个基因
                offspring = New List(Of Chromosome)
                For childIndex As Integer = 1 To populationSize - 1
                    Dim mother As Chromosome = SelectByTournament(population, fitnessScores, rng)
                    Dim father As Chromosome = SelectByTournament(population, fitnessScores, rng)
                    ' Chromosomes start with 5 to 14 genes, and each child takes its father's
                    ' length. The cut therefore lies between 1 and one less than the shorter
                    ' parent's length, so each parent gives the child at least one gene.
                    Dim cut As Integer = rng.Next(1, Math.Min(mother.Genes.Length, father.Genes.Length))
                    ' ToArray builds a new array, so the mutation below never touches a parent's
                    ' genes, including those of the kept best.
                    Dim genes As String() = mother.Genes.Take(cut).Concat(father.Genes.Skip(cut)).ToArray()
                    genes(rng.Next(genes.Length)) = trackConditions.Keys.ElementAt(rng.Next(trackConditions.Count))
                    offspring.Add(New Chromosome(genes))
                Next

                ' 创造下一代
                Dim nextGeneration As New List(Of Chromosome)
                ' The best chromosome so far goes in unchanged, so each round's population holds a
                ' chromosome at least as fit as any before.
                nextGeneration.Add(bestChromosome) ' 精英保留

                ' There are exactly populationSize - 1 children, so one pass fills the list; with
                ' populationSize 1 the loop doesn't run.
                While nextGeneration.Count < populationSize
                    For Each child As Chromosome In offspring
                        nextGeneration.Add(child)
                        If nextGeneration.Count >= populationSize Then
                            Exit For
                        End If
                    Next
                End While

                population = nextGeneration.Take(populationSize).ToList()
            Next

            Dim result As New GeneticOptimizationResult() With {
                .BestSolution = bestChromosome.Genes.ToList(),
                .FinalFitness = bestFitness,
                .Generations = generations,
                .FitnessHistory = fitnessHistory
            }

            Return result
        End Function

        ' 锦标赛选择：两个随机个体中适应度较高者
        Private Function SelectByTournament(population As List(Of Chromosome), fitnessScores As Double(), rng As Random) As Chromosome
            ' The two draws may pick the same individual; on equal fitness the first wins.
            Dim first As Integer = rng.Next(population.Count)
            Dim second As Integer = rng.Next(population.Count)
            Return population(If(fitnessScores(first) >= fitnessScores(second), first, second))
        End Function

        ' 路线适应度：1 / (1 + 成本 + 每对未连接的相邻站 10 + 起终点不符 10)
        Private Function CalculateRouteFitness(route As List(Of String)) As Double
            ' Example: A-B-D-E has linked hops and the right ends, so it scores 1 / (1 + 3) =
            ' 0.25. A-E has the right ends but the link is missing, so it scores 1 / (1 + 1 + 10)
            ' ≈ 0.083. An empty route scores 1 / 11.
            Dim penalty As Double = 0
            For i As Integer = 0 To route.Count - 2
                If Not GetConnections(route(i)).Contains(route(i + 1)) Then penalty += 10
            Next
            ' OrElse short-circuits, so First and Last are only called on a non-empty route.
            If route.Count = 0 OrElse route.First() <> trackConditions.Keys.First() OrElse route.Last() <> trackConditions.Keys.Last() Then penalty += 10
            Return 1 / (1 + CalculateRouteCost(route) + penalty)
        End Function

        ' 由首站、被经过的中间站和末站组成路线
        Private Function BuildRoute(visits As IList(Of Boolean)) As List(Of String)
            ' visits is indexed by position among the intermediate stations (every key but the
            ' first and last), so it needs Count - 2 entries. For example, {True, False, True} on
            ' A to E gives A-B-D-E.
            Dim stations As List(Of String) = trackConditions.Keys.ToList()
            Dim route As New List(Of String) From {stations.First()}
            route.AddRange(stations.Skip(1).Take(stations.Count - 2).Where(Function(station, i) visits(i)))
            route.Add(stations.Last())
            Return route
        End Function

        ' 初始化遗传种群
        Private Function InitializePopulation(populationSize As Integer) As List(Of Chromosome)
            ' Genes are 5 to 14 random station names with repeats allowed; nothing makes them
            ' linked routes.
            Dim population As New List(Of Chromosome)()
            Dim rng As New Random()
            Dim stations As List(Of String) = trackConditions.Keys.ToList()

            For i As Integer = 0 To populationSize - 1
                ' 创建随机路线列表
                Dim routeLength As Integer = rng.Next(5, 15) ' 路线长度
                Dim genes As New List(Of String)

                For j As Integer = 0 To routeLength - 1
                    genes.Add(stations(rng.Next(stations.Count)))
                Next

                population.Add(New Chromosome(genes.ToArray()))
            Next

            Return population
        End Function

        ' 模拟粒子群优化
        Public Function RunParticleSwarmOptimization(particleCount As Integer, iterations As Integer) As SwarmOptimizationResult
            ' Each particle holds one value in 0-1 per intermediate station. The method makes
            ' iterations + 1 passes, each scoring every particle and then moving them all.
            ' particleCount must be at least 1, or globalBest stays Nothing and reading it throws
            ' NullReferenceException.
            Dim swarm As New List(Of Particle)()
            Dim globalBest As Particle = Nothing
            Dim dimensions As Integer = trackConditions.Count - 2 ' 中间站数量
            Dim convergenceHistory As New List(Of Double)()
            Dim rng As New Random()
            Dim searchSpace As New Tuple(Of Double, Double)(0, 1) ' 搜索空间范围

            ' 初始化粒子
            For i As Integer = 0 To particleCount - 1
                Dim position As Double() = InitializeParticlePosition(dimensions, searchSpace)
                ' New Double(dimensions - 1) {} has dimensions elements, all 0, so every particle
                ' starts still.
                Dim velocity As Double() = New Double(dimensions - 1) {} ' 速度数组
                Dim newParticle As New Particle() With {
                    .Position = position,
                    .Velocity = velocity,
                    .BestPosition = DirectCast(position.Clone(), Double()),
                    .BestFitness = Double.MinValue
                }
                swarm.Add(newParticle)
            Next

            ' 迭代优化
            Dim fitness As Double
            For iteration As Integer = 0 To iterations
                For Each member As Particle In swarm
                    ' 位置值不小于0.5的中间站被经过
                    fitness = CalculateRouteFitness(BuildRoute(member.Position.Select(Function(value) value >= 0.5).ToList()))
                    ' 更新最佳位置
                    If fitness > member.BestFitness Then
                        member.BestFitness = fitness
                        ' Clone is needed because Position changes in place each pass; without it,
                        ' BestPosition would follow the current position.
                        member.BestPosition = DirectCast(member.Position.Clone(), Double())
                    End If

                    ' 更新全局最佳位置
                    If globalBest Is Nothing OrElse fitness > globalBest.BestFitness Then
                        ' globalBest is a separate particle holding a copy of the position; only
                        ' its Position and BestFitness are set or read.
                        globalBest = New Particle() With {
                            .Position = DirectCast(member.Position.Clone(), Double()),
                            .BestFitness = fitness
                        }
                    End If
                Next

                ' 按惯性、个体最佳和全局最佳移动粒子，位置保持在0-1之间
                For Each member As Particle In swarm
                    For i As Integer = 0 To dimensions - 1
                        ' Example: velocity 0, position 0.2, personal best 0.2, global best 0.8
                        ' and a draw of 0.5 give 0 + 0 + 1.5 × 0.5 × 0.6 = 0.45, moving the value
                        ' to 0.65, which now takes that station.
                        member.Velocity(i) = 0.7 * member.Velocity(i) + 1.5 * rng.NextDouble() * (member.BestPosition(i) - member.Position(i)) + 1.5 * rng.NextDouble() * (globalBest.Position(i) - member.Position(i))
                        ' Clamping keeps positions in 0-1; the velocity itself is not clamped.
                        member.Position(i) = Math.Max(0, Math.Min(1, member.Position(i) + member.Velocity(i)))
                    Next
                Next
                convergenceHistory.Add(globalBest.BestFitness)
            Next

            Return New SwarmOptimizationResult() With {
                .OptimalSolution = globalBest.Position,
                .BestFitness = globalBest.BestFitness,
                .ConvergenceHistory = convergenceHistory
            }
        End Function

        ' 在搜索空间内均匀分配粒子位置
        Private Function InitializeParticlePosition(dimensions As Integer, range As Tuple(Of Double, Double)) As Double()
            ' Seeded from a new Guid, so particles made within one clock tick get their own positions.
            Dim rng As New Random(Guid.NewGuid().GetHashCode())
            Dim position As Double() = New Double(dimensions - 1) {}

            For i As Integer = 0 To dimensions - 1
                position(i) = range.Item1 + rng.NextDouble() * (range.Item2 - range.Item1)
            Next

            Return position
        End Function

        ''' <summary>
        ''' ParameterValue holds the delay in minutes that HandleEmergency logs.
        ''' </summary>
        Public Class PriorityAdjustment
            Public Property TrainID As String
            Public Property ActionType As AdjustmentActionType
            Public Property ParameterValue As Double
        End Class

        Public Class MaintenanceSchedule
            Public Property SegmentID As String
            Public Property ScheduledDate As DateTime
            Public Property Priority As MaintenancePriority
            Public Property EstimatedDuration As TimeSpan
        End Class

        Public Class LoadRedistribution
            Public Property OverloadedSegment As String
            Public Property RedistributionMap As Dictionary(Of String, Integer)
            Public Property ExpectedLoadReduction As Integer
        End Class

        Public Class DelayPrediction
            Public Property TrainID As String
            Public Property PredictedDelayMinutes As Double
            Public Property ConfidenceLevel As Double
            Public Property PredictionTimestamp As DateTime
            Public Property ValidUntil As DateTime
        End Class

        Public Class FlowOptimizationResult
            Public Property OptimizationTime As TimeSpan
            Public Property TotalTrainsOptimized As Integer
            Public Property IdentifiedBottlenecks As List(Of Bottleneck)
            Public Property FlowAdjustments As List(Of Object)
        End Class

        ''' <summary>
        ''' Severity is CurrentLoad / Capacity, so it is above 1 for every segment
        ''' IdentifyBottlenecks reports.
        ''' </summary>
        Public Class Bottleneck
            Public Property SegmentID As String
            Public Property CurrentLoad As Integer
            Public Property Capacity As Integer
            Public Property Severity As Double
        End Class

        Public Class LoadForecast
            Public Property TimeSlot As DateTime
            Public Property PredictedLoad As Integer
            Public Property PatternType As LoadPatternType
        End Class

        Public Class EmergencyResponsePlan
            Public Property EmergencyType As EmergencyCategory
            Public Property ActivationTime As DateTime
            Public Property AffectedTrains As List(Of String)
            Public Property EvacuationRoutes As List(Of EvacuationRoute)
            Public Property ResourceAllocation As Dictionary(Of String, Integer)
            Public Property CommunicationProtocol As List(Of Object)
            Public Property SafetyProtocols As List(Of Object)
        End Class

        Public Class EvacuationRoute
            Public Property Destination As String
            Public Property Path As List(Of String)
            Public Property EstimatedTime As TimeSpan
            Public Property Capacity As Integer
        End Class

        Public Class SafetyAssessment
            Public Property OverallRiskScore As Double
            Public Property HighRiskTrains As List(Of TrainRiskAssessment)
            Public Property CriticalSegments As List(Of Object)
            Public Property Recommendations As List(Of Object)
            Public Property AssessmentTime As DateTime
        End Class

        Public Class TrainRiskAssessment
            Public Property TrainID As String
            Public Property RiskLevel As Double
            Public Property RiskFactors As List(Of Double)
            Public Property Timestamp As DateTime
        End Class

        Public Class QuantumOptimizationResult
            Public Property BestSolution As Object
            Public Property FitnessScore As Double
            Public Property OptimizationTime As TimeSpan
            Public Property ConvergenceRate As Double
        End Class

        Public Class QuantumParticle
            Public Property Alpha As Double
            Public Property Beta As Double
            Public Property Measured As Boolean
        End Class

        Public Class AuditRecord
            Public Property OperationID As String
            Public Property Timestamp As DateTime
            Public Property OperationType As String
            Public Property Parameters As String
            Public Property Hash As String
        End Class

        Public Class GeneticOptimizationResult
            Public Property BestSolution As List(Of String)
            Public Property FinalFitness As Double
            Public Property Generations As Integer
            Public Property FitnessHistory As List(Of Double)
            Public Property DiversityIndex As Double
        End Class

        ''' <summary>
        ''' Genes is the array passed in, not a copy.
        ''' </summary>
        Public Class Chromosome
            Public Property Genes As String()

            Public Sub New(geneArray As String())
                Genes = geneArray
            End Sub
        End Class

        Public Class SwarmOptimizationResult
            Public Property OptimalSolution As Double()
            Public Property BestFitness As Double
            Public Property ConvergenceHistory As List(Of Double)
            Public Property SwarmDiversity As Double
        End Class

        Public Class Particle
            Public Property Position As Double()
            Public Property Velocity As Double()
            Public Property BestPosition As Double()
            Public Property BestFitness As Double
        End Class

        ''' <summary>
        ''' DistanceToNextTrain is 0 when another train shares the station, and Double.MaxValue when
        ''' no train is ahead on the route.
        ''' </summary>
        Public Class TrainState
            Public Property TrainID As String
            Public Property Priority As Integer
            Public Property CurrentSpeed As Double
            Public Property MaxSpeed As Double
            Public Property RecommendedSpeed As Double
            Public Property DistanceToNextTrain As Double
            Public Property SafeDistance As Double
            Public Property TrackCondition As Integer
            Public Property CurrentLoad As Double
        End Class

        Public Class SafetyAction
            Public Property ActionType As SafetyActionType
            Public Property ParameterValue As Double
            Public Property ActionRequired As Boolean
        End Class

        ''' <summary>
        ''' [Operator] is bracketed because Operator is a VB keyword.
        ''' </summary>
        Public Class AuditOperation
            Public Property ID As Integer
            Public Property Timestamp As DateTime
            Public Property Type As String
            Public Property [Operator] As String
            Public Property Parameters As String
        End Class

        ''' <summary>
        ''' Its Hash is the SHA-256 of the previous block's hash joined to its operation's hash.
        ''' </summary>
        Public Class AuditBlock
            Public Property PreviousHash As String
            Public Property OperationHash As String
            Public Property Hash As String

            Public Function CalculateHash() As String
                Using sha As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create()
                    Return Convert.ToBase64String(sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(PreviousHash & OperationHash)))
                End Using
            End Function
        End Class

        Public Class AuditChain
            Private ReadOnly blocks As New List(Of AuditBlock)

            Public Sub AddBlock(block As AuditBlock)
                blocks.Add(block)
            End Sub
        End Class

        Public Class DelayRecord
            Public Property HourOfDay As Integer
            Public Property DayOfWeek As Integer
            Public Property WeatherCondition As Integer
            Public Property TrackCondition As Integer
            Public Property TrainLoad As Double
            Public Property HistoricalAverageDelay As Double
            Public Property DelayMinutes As Double
        End Class

        ''' <summary>
        ''' Linear autoregressive model: the next value is a weighted sum of the previous ones plus
        ''' a bias, fitted by stochastic gradient descent.
        ''' </summary>
        Public Class AutoregressiveModel
            Private weights As Double()
            Private bias As Double

            ''' <summary>
            ''' Each sample holds the previous values followed by the value to predict.
            ''' </summary>
            Public Sub Train(trainingSet As List(Of Double()), epochs As Integer, learningRate As Double)
                ' New Double(n) {} has n + 1 elements, so there is one weight per history value
                ' and the sample's last element is the target. trainingSet must not be empty.
                weights = New Double(trainingSet(0).Length - 2) {}
                bias = 0
                For epoch As Integer = 1 To epochs
                    For Each sample As Double() In trainingSet
                        ' The error is prediction minus target. Each step moves every weight
                        ' against its input times the error, which is the gradient of half the
                        ' squared error.
                        Dim errorValue As Double = Predict(sample) - sample(weights.Length)
                        For i As Integer = 0 To weights.Length - 1
                            weights(i) -= learningRate * errorValue * sample(i)
                        Next
                        bias -= learningRate * errorValue
                    Next
                Next
            End Sub

            Private Function Predict(values As IList(Of Double)) As Double
                Dim result As Double = bias
                For i As Integer = 0 To weights.Length - 1
                    result += weights(i) * values(i)
                Next
                Return result
            End Function

            ''' <summary>
            ''' Predicts steps values one after another from the last values, each kept within 0-1.
            ''' </summary>
            Public Function PredictSequence(seed As Double(), steps As Integer) As Double()
                Dim window As New List(Of Double)(seed)
                Dim predictions As New List(Of Double)
                For stepIndex As Integer = 1 To steps
                    ' The last weights.Length values of the window feed each step, so predictions
                    ' feed back in. The seed needs at least that many values.
                    Dim nextValue As Double = Math.Max(0, Math.Min(1, Predict(window.Skip(window.Count - weights.Length).ToList())))
                    predictions.Add(nextValue)
                    window.Add(nextValue)
                Next
                Return predictions.ToArray()
            End Function
        End Class

        ''' <summary>
        ''' Least-squares linear regression with an intercept, solved from the normal equations.
        ''' </summary>
        Public Class LinearRegressionModel
            Private coefficients As Double()
            Private rSquared As Double

            Public Sub Train(data As List(Of Double()), targets As Double())
                Dim size As Integer = data(0).Length + 1
                ' size is the feature count plus one for the intercept. The matrix is size by size
                ' + 1: the normal equations XᵀX with Xᵀy in the last column. data must not be
                ' empty, and all rows must have the same length.
                Dim matrix(size - 1, size) As Double
                For row As Integer = 0 To data.Count - 1
                    Dim x As Double() = New Double() {1.0}.Concat(data(row)).ToArray()
                    For i As Integer = 0 To size - 1
                        For j As Integer = 0 To size - 1
                            matrix(i, j) += x(i) * x(j)
                        Next
                        matrix(i, size) += x(i) * targets(row)
                    Next
                Next
                ' A small ridge term keeps the system solvable when a feature never changes.
                For i As Integer = 0 To size - 1
                    matrix(i, i) += 0.000001
                Next
                ' Gaussian elimination with partial pivoting.
                For column As Integer = 0 To size - 1
                    Dim pivot As Integer = column
                    For r As Integer = column + 1 To size - 1
                        If Math.Abs(matrix(r, column)) > Math.Abs(matrix(pivot, column)) Then pivot = r
                    Next
                    For j As Integer = 0 To size
                        Dim temp As Double = matrix(column, j)
                        matrix(column, j) = matrix(pivot, j)
                        matrix(pivot, j) = temp
                    Next
                    ' Every other row, above and below the pivot, is cleared, so the matrix ends
                    ' up diagonal and each coefficient is a single division.
                    For r As Integer = 0 To size - 1
                        If r <> column Then
                            Dim factor As Double = matrix(r, column) / matrix(column, column)
                            For j As Integer = column To size
                                matrix(r, j) -= factor * matrix(column, j)
                            Next
                        End If
                    Next
                Next
                coefficients = Enumerable.Range(0, size).Select(Function(i) matrix(i, size) / matrix(i, i)).ToArray()

                ' R squared compares the residuals with the spread of the targets. If every target
                ' is equal the spread is 0, and the value is set to 1.
                Dim mean As Double = targets.Average()
                Dim totalSquares As Double = targets.Sum(Function(target) (target - mean) ^ 2)
                Dim residualSquares As Double = Enumerable.Range(0, data.Count).Sum(Function(row) (targets(row) - Predict(data(row))) ^ 2)
                rSquared = If(totalSquares > 0, Math.Max(0, Math.Min(1, 1 - residualSquares / totalSquares)), 1)
            End Sub

            Public Function Predict(features As Double()) As Double
                ' coefficients(0) is the intercept, and features must be in the order and scaling
                ' used in training.
                Return coefficients(0) + features.Select(Function(value, i) value * coefficients(i + 1)).Sum()
            End Function

            ''' <summary>
            ''' The fit's R squared, between 0 and 1.
            ''' </summary>
            Public Function GetPredictionConfidence(features As Double()) As Double
                Return rSquared
            End Function
        End Class

        Public Enum LoadPatternType As Integer
            Peak = 0
            OffPeak = 1
            Normal = 2
            Anomalous = 3
        End Enum

        Public Enum AdjustmentActionType As Integer
            Delay = 0
            Reroute = 1
            Hold = 2
            PriorityAdjust = 3
        End Enum

        Public Enum SafetyActionType As Integer
            ReduceSpeed = 0
            ApplyBrakes = 1
            EmergencyStop = 2
        End Enum

        Public Enum EmergencyCategory As Integer
            Fire = 0
            Medical = 1
            Security = 2
            Technical = 3
            Natural = 4
        End Enum

        Public Enum MaintenancePriority As Integer
            Low = 0
            Normal = 1
            High = 2
            Critical = 3
        End Enum
    End Class
End Namespace
