Imports System.IO
Imports IKS.DTM.FDT.Runtime
Imports Frame

''' <summary>The DTM's start from the frame.</summary>
Public Class CDtmStartTests

    ''' <summary>The frame as the start makes it: the DTM registered, on the simulated device (or without one).</summary>
    Public Shared Function StartFrame(Optional ByVal a_Device As HartDevice.CHartDevice = Nothing) As CFrame
        CFrame.RegisterAssembly(GetType(ha45d001_1_00.CDtmMain).Assembly, True)
        Dim frame As New CFrame(a_Device)
        frame.Show()
        CUserDriver.Pump(100)
        Return frame
    End Function

    ''' <summary>The frame on the simulated device, after the DTM has read the device (its writes need that).</summary>
    Public Shared Function StartOnline(ByVal a_Device As HartDevice.CHartDevice) As CFrame
        Dim frame As CFrame = StartFrame(a_Device)
        frame.Dtm.ReadFromDevice()
        CUserDriver.PumpUntil(Function() frame.Dtm.Parameter("DEVICE_READ_DONE").Value <> "")
        Return frame
    End Function

    <Fact>
    Public Sub AboutShowsVersionOnlyWithRuntimeContext()
        Using frame As CFrame = StartFrame(), driver As New CUserDriver()
            frame.Dtm.AboutDialog()
            frame.Dtm.RTContext = Nothing
            frame.Dtm.AboutDialog()
            Assert.Equal(New String() {"IKS DTM Version: 1.0.0.0", "IKS DTM Version: "}, driver.Messages.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub FrameFindsTheDtmOnlyWhileRegistered()
        Dim dtmAssembly = GetType(ha45d001_1_00.CDtmMain).Assembly
        CFrame.RegisterAssembly(dtmAssembly, True)
        Assert.Contains(GetType(ha45d001_1_00.CDtmGUIControl), CRTRegisterServices.GetRegisteredTypes(CRTRegisterServices.RTCommProtocolId.HART))
        CFrame.RegisterAssembly(dtmAssembly, False)
        Assert.Empty(CRTRegisterServices.GetRegisteredTypes(CRTRegisterServices.RTCommProtocolId.HART))
        Assert.Throws(Of InvalidOperationException)(Function() New CFrame(Nothing))
    End Sub

    <Fact>
    Public Sub WindowLayoutAndNavigationWidth()
        Using frame As CFrame = StartFrame()
            Dim gui = frame.DtmGUI
            Assert.Equal(90, gui.IdentificationArea.Height)
            Assert.True(gui.NavigationArea.Right <= gui.Splitter.Left AndAlso gui.Splitter.Right <= gui.ApplicationArea.Left)
            Assert.True(gui.StatusBar.Top >= gui.ApplicationArea.Bottom)
            ' automatic width: the tree's width, at least the minimum and at most a third of the window (DTMCommon.xml)
            gui.NavigationArea.TreeView.SelectedNode = Nothing
            gui.NavigationArea.TreeView.SelectedNode = gui.NavigationArea.TreeView.Nodes(0)
            CUserDriver.Pump(100)
            Assert.InRange(gui.Splitter.SplitPosition, 150, gui.Width \ 3)
            ' a click on the minus glyph of an expanded node collapses it, a click on its text expands it
            Dim tree As TreeView = gui.NavigationArea.TreeView
            Dim node As TreeNode = tree.Nodes(0)
            node.Expand()
            CUserDriver.Pump(100)
            Dim x As Integer = 0
            Dim y As Integer = node.Bounds.Y + node.Bounds.Height \ 2
            While tree.HitTest(x, y).Location <> TreeViewHitTestLocations.PlusMinus
                x += 1
            End While
            Dim click As New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
            CUserDriver.Raise(tree, "MouseDown", click)
            CUserDriver.Raise(tree, "MouseUp", click)
            CUserDriver.Pump(100)
            Assert.False(node.IsExpanded)
            click = New MouseEventArgs(MouseButtons.Left, 1, node.Bounds.X + 4, y, 0)
            CUserDriver.Raise(tree, "MouseDown", click)
            CUserDriver.Raise(tree, "MouseUp", click)
            CUserDriver.Pump(100)
            Assert.True(node.IsExpanded)
        End Using
        ' automatic width off: the stored initial width
        Dim common As String = Path.Combine(DtmMainLib.Tools.CXML.InstallPath, "XMLData", "DTMCommon.xml")
        Dim original As String = File.ReadAllText(common)
        Try
            File.WriteAllText(common, original.Replace("CALCULATION</Key><Value>true", "CALCULATION</Key><Value>false"))
            Using frame As CFrame = StartFrame()
                Assert.Equal(220, frame.DtmGUI.Splitter.SplitPosition)
            End Using
        Finally
            File.WriteAllText(common, original)
        End Try
    End Sub

End Class
