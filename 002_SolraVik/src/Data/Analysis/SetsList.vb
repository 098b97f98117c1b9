Imports System.Drawing
Imports System.Xml
Imports SolraVik.CytoSettings
Imports SolraVik.Data.ParticleHandling.Channel
Imports SolraVik.Serializing

Namespace Data.Analysis

    ''' <summary>
    ''' The sets of a workspace, in display order. Sets added with ListID -1 (or one already
    ''' used in the list) get the next free ListID.
    ''' </summary>
    <Serializable>
    Public Class SetsList
        Inherits List(Of CytoSet)

        ''' <summary>A particle belongs only to the first gate-based set (in list order) holding it.</summary>
        Public Property ExclusiveSets As Boolean

        Public Shadows Sub Add(s As CytoSet)
            If s.ListID < 0 OrElse FindSetById(s.ListID) IsNot Nothing Then
                s.ListID = If(Count = 0, 0, Math.Max(0, Me.Max(Function(x) x.ListID))) + 1
            End If
            MyBase.Add(s)
        End Sub

        Public Function FindSetById(id As Integer) As CytoSet
            Return Find(Function(s) s.ListID = id)
        End Function

        Public Function FindSetByName(name As String) As CytoSet
            Return Find(Function(s) s.Name = name)
        End Function

        ''' <summary>Moves the set one place up or down the list.</summary>
        Public Sub moveSet(s As CytoSet, up As Boolean)
            Dim i = IndexOf(FindSetById(s.ListID))
            Dim j = If(up, i - 1, i + 1)
            If i < 0 OrElse j < 0 OrElse j >= Count Then Return
            Dim t = Me(j)
            Me(j) = Me(i)
            Me(i) = t
        End Sub

        ''' <summary>Deletes the gates on these axes from this list's set with the ListID of s.</summary>
        Public Sub deleteGate(s As gateBasedSet, xAxis As Axis, yAxis As Axis)
            DirectCast(FindSetById(s.ListID), gateBasedSet).deleteGate(xAxis, yAxis)
            If ExclusiveSets Then InvalidateGatebasedSets()
        End Sub

        ''' <summary>Puts the (moved) gate into this list's set with the ListID of s, in place of the gate on its axes.</summary>
        Public Sub updateGateDefinition(s As gateBasedSet, gate As Gate)
            DirectCast(FindSetById(s.ListID), gateBasedSet).replaceGate(gate)
            If ExclusiveSets Then InvalidateGatebasedSets()
        End Sub

        Public Sub InvalidateGatebasedSets()
            For Each s In OfType(Of gateBasedSet)()
                s.Invalid = True
            Next
        End Sub

#Region "Set library XML"
        ''' <summary>
        ''' Writes the sets (but the default set) as XML. Channels are written by name, so the
        ''' library can be read for another instrument having channels of these names.
        ''' </summary>
        Public Shared Sub XmlSerialize(sets As SetsList, cytoSettings As SolraVikSetting, fileName As String)
            Dim doc As New CytoXmlDocument(cytoSettings) With {.SetList = sets}
            Dim root = doc.CreateElement("SetsList")
            root.SetAttribute("ExclusiveSets", XmlConvert.ToString(sets.ExclusiveSets))
            doc.AppendChild(root)
            For Each s In sets
                If TypeOf s Is DefaultSet Then Continue For
                root.AppendChild(WriteSet(doc, s))
            Next
            doc.Save(fileName)
        End Sub

        Public Shared Function XmlDeSerialize(cytoSettings As SolraVikSetting, fileName As String) As SetsList
            Dim doc As New CytoXmlDocument(cytoSettings) With {.SetList = New SetsList}
            doc.Load(fileName)
            Dim root = doc.DocumentElement
            doc.SetList.ExclusiveSets = XmlConvert.ToBoolean(root.GetAttribute("ExclusiveSets"))
            Dim elements = root.ChildNodes.OfType(Of XmlElement)().ToList()
            For Each el In elements
                doc.SetList.Add(ReadSet(doc, el))
            Next
            ' Second pass: the sets a combined or or-set is made of, by ListID
            For Each el In elements
                Dim s = doc.SetList.FindSetById(Integer.Parse(el.GetAttribute("ListID")))
                Dim parts = el.GetAttribute("Sets").Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(id) doc.SetList.FindSetById(Integer.Parse(id))).ToList()
                If TypeOf s Is combinedSet Then DirectCast(s, combinedSet).UpdateSubSets(parts(0), parts(1))
                If TypeOf s Is OrSet Then DirectCast(s, OrSet).UpdateSets(parts)
                If TypeOf s Is UnassignedParticlesSet Then DirectCast(s, UnassignedParticlesSet).allSets = doc.SetList
            Next
            Return doc.SetList
        End Function

        Private Shared Function WriteSet(doc As CytoXmlDocument, s As CytoSet) As XmlElement
            Dim el = doc.CreateElement("Set")
            el.SetAttribute("Class", s.GetType().Name)
            el.SetAttribute("Name", s.Name)
            el.SetAttribute("ListID", XmlConvert.ToString(s.ListID))
            el.SetAttribute("Color", XmlConvert.ToString(s.colorOfSet.ToArgb()))
            el.SetAttribute("Visible", XmlConvert.ToString(s.Visible))
            Select Case True
                Case TypeOf s Is gateBasedSet
                    For Each g In DirectCast(s, gateBasedSet).allGates
                        el.AppendChild(WriteGate(doc, g))
                    Next
                Case TypeOf s Is combinedSet
                    Dim c = DirectCast(s, combinedSet)
                    el.SetAttribute("Combination", c.GateCombination.ToString())
                    el.SetAttribute("Sets", c.Set1.ListID & " " & c.Set2.ListID)
                Case TypeOf s Is OrSet
                    Dim o = DirectCast(s, OrSet)
                    el.SetAttribute("AutoSet", XmlConvert.ToString(o.AutoSet))
                    el.SetAttribute("Sets", String.Join(" ", o.SetList.Select(Function(x) x.ListID)))
                Case TypeOf s Is ImageFocusSet
                    Dim f = DirectCast(s, ImageFocusSet)
                    el.SetAttribute("Focus", f.Focus.ToString())
                    el.SetAttribute("Min", XmlConvert.ToString(f.ratioMin))
                    el.SetAttribute("Max", XmlConvert.ToString(f.ratioMax))
            End Select
            Return el
        End Function

        Private Shared Function ReadSet(doc As CytoXmlDocument, el As XmlElement) As CytoSet
            Dim name = el.GetAttribute("Name")
            Dim c = Color.FromArgb(XmlConvert.ToInt32(el.GetAttribute("Color")))
            Dim id = XmlConvert.ToInt32(el.GetAttribute("ListID"))
            Dim vis = XmlConvert.ToBoolean(el.GetAttribute("Visible"))
            Dim s As CytoSet
            Select Case el.GetAttribute("Class")
                Case NameOf(gateBasedSet)
                    Dim g As New gateBasedSet(name, c)
                    For Each ge In el.ChildNodes.OfType(Of XmlElement)()
                        g.addGate(ReadGate(doc, ge))
                    Next
                    s = g
                Case NameOf(combinedSet)
                    s = New combinedSet(name, c, Nothing, Nothing, [Enum].Parse(GetType(SetsCombinationType), el.GetAttribute("Combination")), Nothing, id, vis)
                Case NameOf(OrSet)
                    s = New OrSet(name, c, New List(Of CytoSet), Nothing, XmlConvert.ToBoolean(el.GetAttribute("AutoSet")), id, vis)
                Case NameOf(ImageFocusSet)
                    s = New ImageFocusSet([Enum].Parse(GetType(ImageFocusSet.FocusEnum), el.GetAttribute("Focus")), Nothing, XmlConvert.ToSingle(el.GetAttribute("Min")), XmlConvert.ToSingle(el.GetAttribute("Max"))) With {.Name = name, .colorOfSet = c}
                Case NameOf(UnassignedParticlesSet)
                    s = New UnassignedParticlesSet(Nothing, c)
                Case NameOf(AllImagesSet)
                    s = New AllImagesSet()
                Case NameOf(SuccessFullyCroppedImagesSet)
                    s = New SuccessFullyCroppedImagesSet()
                Case NameOf(FailedCropImagesSet)
                    s = New FailedCropImagesSet()
                Case Else
                    Throw New NotSupportedException("Unknown set type in set library: " & el.GetAttribute("Class"))
            End Select
            s.ListID = id
            s.Visible = vis
            s.colorOfSet = c
            Return s
        End Function

        Private Shared Function WriteGate(doc As CytoXmlDocument, g As Gate) As XmlElement
            Dim el = doc.CreateElement("Gate")
            el.SetAttribute("Type", g.Type.ToString())
            If TypeOf g Is RangeGate Then
                Dim r = DirectCast(g, RangeGate)
                el.AppendChild(WriteAxis(doc, r.Axis))
                el.SetAttribute("Min", XmlConvert.ToString(r.Min))
                el.SetAttribute("Max", XmlConvert.ToString(r.Max))
                Return el
            End If
            Dim g2 = DirectCast(g, Gate2D)
            el.AppendChild(WriteAxis(doc, g2.XAxis))
            el.AppendChild(WriteAxis(doc, g2.YAxis))
            For Each p In g2.GetOutline(g2.XAxis, g2.YAxis)
                Dim pe = doc.CreateElement("Point")
                pe.SetAttribute("X", XmlConvert.ToString(p.X))
                pe.SetAttribute("Y", XmlConvert.ToString(p.Y))
                el.AppendChild(pe)
            Next
            Return el
        End Function

        Private Shared Function ReadGate(doc As CytoXmlDocument, el As XmlElement) As Gate
            Dim axes = el.GetElementsByTagName("Axis").OfType(Of XmlElement)().Where(Function(a) a.ParentNode Is el).Select(Function(a) ReadAxis(doc, a)).ToList()
            Dim pts = el.GetElementsByTagName("Point").OfType(Of XmlElement)().Select(Function(p) New PointF(XmlConvert.ToSingle(p.GetAttribute("X")), XmlConvert.ToSingle(p.GetAttribute("Y")))).ToList()
            Select Case CType([Enum].Parse(GetType(GateType), el.GetAttribute("Type")), GateType)
                Case GateType.RangeGate
                    Return New RangeGate(axes(0), XmlConvert.ToSingle(el.GetAttribute("Min")), XmlConvert.ToSingle(el.GetAttribute("Max")))
                Case GateType.RectangleGate
                    Return New RectangleGate(axes(0), axes(1), pts(0).X, pts(2).X, pts(0).Y, pts(2).Y)
                Case GateType.PolygonGate
                    Return New PolygonGate(axes(0), axes(1), pts)
                Case Else
                    Return New FreeFormGate(axes(0), axes(1), pts)
            End Select
        End Function

        Private Shared Function WriteAxis(doc As CytoXmlDocument, a As Axis) As XmlElement
            Dim el = doc.CreateElement("Axis")
            el.SetAttribute("Log", XmlConvert.ToString(a.isLog))
            Dim r = TryCast(a, RatioAxis)
            If r IsNot Nothing Then
                el.AppendChild(WriteAxis(doc, r.AxisNumerator))
                el.AppendChild(WriteAxis(doc, r.AxisDenominator))
            Else
                Dim s = DirectCast(a, SingleAxis)
                el.SetAttribute("Channel", s.Channel.ChannelInfo.name)
                el.SetAttribute("Parameter", s.Parameter.ToString())
            End If
            Return el
        End Function

        Private Shared Function ReadAxis(doc As CytoXmlDocument, el As XmlElement) As Axis
            Dim res As Axis
            Dim parts = el.ChildNodes.OfType(Of XmlElement)().ToList()
            If parts.Count = 2 Then
                res = New RatioAxis(ReadAxis(doc, parts(0)), ReadAxis(doc, parts(1)))
            Else
                Dim chName = el.GetAttribute("Channel")
                Dim ch = doc.CytoSettings.ChannelList.FirstOrDefault(Function(w) w.ChannelInfo.name = chName)
                If ch Is Nothing Then Throw New SolraVikDoesNotHaveThisChannelException(chName)
                res = New SingleAxis(ch, [Enum].Parse(GetType(ChannelData.ParameterSelector), el.GetAttribute("Parameter")), doc.CytoSettings)
            End If
            res.isLog = XmlConvert.ToBoolean(el.GetAttribute("Log"))
            Return res
        End Function
#End Region
    End Class
End Namespace
