Imports System.IO
Imports System.Reflection
Imports C1.Win.C1Chart
Imports C1.Win.C1FlexGrid
Imports Frame

''' <summary>The conversion (linearisation) table, its setup wizard and its editor, driven as a user would.</summary>
Public Class CConversionTableTests

    Private m_Device As New HartDevice.CHartDevice()

    ''' <summary>The shown pick list that offers a text (a unit parameter of the wizard).</summary>
    Private Shared Function Combo(ByVal a_Panel As Control, ByVal a_Item As String, Optional ByVal a_NotItem As String = "-") As ComboBox
        For Each ctrl As Control In a_Panel.Controls.Find("ComboBox1", True)
            Dim items As ComboBox.ObjectCollection = CType(ctrl, ComboBox).Items
            If ctrl.Visible AndAlso ctrl.Parent.Visible AndAlso items.Contains(a_Item) AndAlso Not items.Contains(a_NotItem) Then Return CType(ctrl, ComboBox)
        Next
        Return Nothing
    End Function

    ''' <summary>Types a value into a cell of the grid and presses Enter.</summary>
    Private Shared Sub EditCell(ByVal a_Grid As C1FlexGrid, ByVal a_Row As Integer, ByVal a_Col As Integer, ByVal a_Text As String)
        a_Grid.Select(a_Row, a_Col)
        CUserDriver.Raise(a_Grid, "KeyPress", New KeyPressEventArgs(a_Text(0)))
        a_Grid.Editor.Text = a_Text
        CUserDriver.Raise(a_Grid.Editor, "KeyDown", New KeyEventArgs(Keys.Enter))
    End Sub

    Private Shared Function Cell(ByVal a_Grid As C1FlexGrid, ByVal a_Row As Integer, ByVal a_Col As Integer) As Double
        Return CDbl(a_Grid(a_Row, a_Col))
    End Function

    <Fact>
    Public Sub ConversionSetupComputesChecksExportsAndStoresTheTable()
        Dim csv As String = Path.Combine(Path.GetTempPath(), "conversion_setup.csv")
        File.Delete(csv)
        Using frame As CFrame = CDtmStartTests.StartFrame(), driver As New CUserDriver()
            Dim panel As Control = CUserDriver.Open(frame, "ConversionSetup")
            Dim nextButton As Button = CUserDriver.WizardButton(panel, "Next")
            Dim grid As C1FlexGrid = CUserDriver.Find(Of C1FlexGrid)(panel, "fgTable")
            ' a length unit goes straight to the table, a flow unit to the flumes
            nextButton.PerformClick()
            Combo(panel, "m³").SelectedItem = "cm"
            nextButton.PerformClick()
            Assert.True(grid.Visible)
            CUserDriver.WizardButton(panel, "Cancel").PerformClick()
            nextButton.PerformClick()
            Combo(panel, "m³").SelectedItem = "m³/h"
            nextButton.PerformClick()
            Assert.Equal(5, CUserDriver.Find(Of ComboBox)(panel, "FlumeType").SelectedIndex)
            nextButton.PerformClick()
            Assert.True(Cell(grid, 30, 2) > Cell(grid, 2, 2) AndAlso Cell(grid, 2, 2) > 0)
            CUserDriver.WizardButton(panel, "Cancel").PerformClick()
            ' a volume unit: the tank shapes, with their pictures, chosen with the arrows
            nextButton.PerformClick()
            Combo(panel, "m³").SelectedItem = "m³"
            nextButton.PerformClick()
            Dim shape As ComboBox = CUserDriver.Find(Of ComboBox)(panel, "TankShape")
            Assert.Equal(1, shape.SelectedIndex)
            ' a field its shape hides is not checked on Next
            shape.SelectedIndex = 7
            CUserDriver.Find(Of TextBox)(CUserDriver.Prm(panel, "Cap length"), "TextBox1").Text = "2000"
            shape.SelectedIndex = 1
            CUserDriver.Find(Of Button)(panel, "TankShapeSelectorNext").PerformClick()
            CUserDriver.Find(Of Button)(panel, "TankShapeSelectorNext").PerformClick()
            CUserDriver.Find(Of Button)(panel, "TankShapeSelectorBack").PerformClick()
            CUserDriver.Find(Of Button)(panel, "TankShapeSelectorNext").PerformClick()
            Assert.Equal(3, shape.SelectedIndex)
            Assert.True(CUserDriver.Prm(panel, "Cylinder length").Visible)
            Dim picture As PictureBox = CUserDriver.Find(Of PictureBox)(panel, "PictureBox1")
            Assert.True(picture.Visible AndAlso picture.Image IsNot Nothing)
            ' the frame shows the page whole beside the tree expanded whole
            frame.DtmGUI.NavigationArea.TreeView.ExpandAll()
            Assert.False(CType(panel, ScrollableControl).HorizontalScroll.Visible)
            ' a vertical cylinder, 2 m high and 2 m wide: 30 points up to 2 pi m³
            nextButton.PerformClick()
            Assert.Equal(0, Cell(grid, 1, 2))
            Assert.Equal(2, Cell(grid, 30, 1))
            Assert.Equal(6.28, Cell(grid, 30, 2))
            Dim chart As C1Chart = CUserDriver.Find(Of C1Chart)(panel, "C1Chart1")
            Assert.True(chart.Visible)
            Assert.InRange(chart.Right, chart.Left, panel.ClientSize.Width)
            Assert.Equal(30, chart.ChartGroups(0).ChartData.SeriesList(0).Y.Length)
            ' refused entries keep the cell
            EditCell(grid, 5, 2, "-1")
            EditCell(grid, 5, 2, "100")
            Assert.Equal(2, driver.Messages.Count)
            Assert.Contains("less than zero", driver.Messages(0))
            Assert.EndsWith(Cell(grid, 6, 2).ToString(), driver.Messages(1))
            Assert.Equal(Cell(grid, 5, 2), 4 * 6.28 / 29, 2)
            driver.AnswerFile(csv)
            CUserDriver.Find(Of Button)(panel, "Export").PerformClick()
            Dim lines() As String = File.ReadAllLines(csv)
            Assert.Equal(31, lines.Length)
            Assert.Equal("Level;Conversion", lines(0))
            ' Finish stores the table in the DTM's parameters
            nextButton.PerformClick()
            Assert.Equal("30", frame.Dtm.Parameter("CONV_TABLE_SIZE").Value)
            Assert.Equal(2 * Math.PI, frame.Dtm.Parameter("CONV_VOLUME_30").DoubleValue, 5)
            Assert.True(frame.Dtm.ClosePanel())
            ' changing a unit converts the stored table, and the scale of a volume output
            frame.Dtm.Parameter("OUTPUT_FUNCTION").Value = "3"
            panel = CUserDriver.Open(frame, "ConversionSetup")
            CUserDriver.WizardButton(panel, "Next").PerformClick()
            Combo(panel, "m³").SelectedItem = "l"
            Assert.Equal(2000 * Math.PI, frame.Dtm.Parameter("CONV_VOLUME_30").DoubleValue, 2)
            Assert.Equal(New Object() {100000.0, "l", MIDETRA.DTM.PrivateFunctions.TParameterFlags.Modified}, New Object() {frame.Dtm.Parameter("SCALE_MAX_VOL").DoubleValue, frame.Dtm.Parameter("SCALE_MAX_VOL").Unit, frame.Dtm.Parameter("SCALE_MAX_VOL").ParameterFlags})
            Combo(panel, "m³").SelectedItem = "bbl"
            Assert.Equal(39.52, frame.Dtm.Parameter("CONV_VOLUME_30").DoubleValue, 2)
            Combo(panel, "cm", "m³").SelectedItem = "cm"
            Assert.Equal(200, frame.Dtm.Parameter("CONV_LEVEL_30").DoubleValue, 5)
            ' a 1.5 m tank in mm
            Combo(panel, "cm", "m³").SelectedItem = "mm"
            CUserDriver.WizardButton(panel, "Next").PerformClick()
            CUserDriver.Find(Of TextBox)(CUserDriver.Prm(panel, "Cylinder length"), "TextBox1").Text = "1500"
            CUserDriver.WizardButton(panel, "Next").PerformClick()
            Assert.True(CUserDriver.Find(Of C1FlexGrid)(panel, "fgTable").Visible)
            ' Cancel gives the volume scale and the table's levels back as they were
            CUserDriver.WizardButton(panel, "Cancel").PerformClick()
            Assert.Equal(New Object() {100.0, "m³"}, New Object() {frame.Dtm.Parameter("SCALE_MAX_VOL").DoubleValue, frame.Dtm.Parameter("SCALE_MAX_VOL").Unit})
            Assert.Equal(2, frame.Dtm.Parameter("CONV_LEVEL_30").DoubleValue, 5)
        End Using
    End Sub

    <Fact>
    Public Sub TableEditorEditsImportsAndStoresTheTable()
        Dim csv As String = Path.Combine(Path.GetTempPath(), "table_import.csv")
        Using frame As CFrame = CDtmStartTests.StartOnline(m_Device), driver As New CUserDriver()
            frame.Dtm.Parameter("CONV_TABLE_SIZE").Value = "3"
            For i As Integer = 1 To 3
                frame.Dtm.Parameter("CONV_LEVEL_" & i).Value = CStr(i)
                frame.Dtm.Parameter("CONV_VOLUME_" & i).Value = CStr(10 * i)
            Next
            Dim panel As Control = CUserDriver.Open(frame, "ConversionTable")
            Dim grid As C1FlexGrid = CUserDriver.Find(Of C1FlexGrid)(panel, "fgTable")
            Dim accept As Button = CUserDriver.Find(Of Button)(panel, "btnAccept")
            Assert.Equal(30, Cell(grid, 3, 2))
            Assert.False(accept.Enabled)
            ' a click on the chart selects the point's row
            Dim chart As C1Chart = CUserDriver.Find(Of C1Chart)(panel, "C1Chart1")
            Dim x, y As Integer
            chart.ChartGroups(0).DataCoordToCoord(2, 20, x, y)
            CUserDriver.Raise(chart, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
            Assert.Equal(2, grid.Row)
            ' insert a point before row 2, fill it, accept
            CUserDriver.Find(Of Button)(panel, "btnInsert").PerformClick()
            EditCell(grid, 2, 1, "1.5")
            EditCell(grid, 2, 2, "15")
            accept.PerformClick()
            Assert.Equal("4", frame.Dtm.Parameter("CONV_TABLE_SIZE").Value)
            Assert.Equal(15, frame.Dtm.Parameter("CONV_VOLUME_2").DoubleValue)
            Assert.Equal(30, frame.Dtm.Parameter("CONV_VOLUME_4").DoubleValue)
            ' a later change of the accepted table counts, also in the point the load did not have
            EditCell(grid, 4, 2, "35")
            driver.Answer(DialogResult.No)
            Assert.False(frame.Dtm.ClosePanel())
            Assert.Equal("The conversion table has not been stored. Close it anyway?", driver.Messages.Last())
            ' delete row 1; closing with the table not stored asks
            grid.Select(1, 1)
            CUserDriver.Find(Of Button)(panel, "btnDelete").PerformClick()
            Assert.Equal(1.5, Cell(grid, 1, 1))
            driver.Answer(DialogResult.No)
            Assert.False(frame.Dtm.ClosePanel())
            Assert.Equal("The conversion table has not been stored. Close it anyway?", driver.Messages.Last())
            accept.PerformClick()
            Assert.Equal("3", frame.Dtm.Parameter("CONV_TABLE_SIZE").Value)
            ' import: the first line is skipped, rows up to the first one that is not monotonic
            File.WriteAllLines(csv, New String() {"Level;Volume", "0;0", "1;100", "2;250", "3;200", "4;300"})
            driver.AnswerFile(csv)
            CUserDriver.Find(Of Button)(panel, "ButtonImport").PerformClick()
            Assert.Equal(250, Cell(grid, 3, 2))
            Assert.Null(grid(4, 2))
            accept.PerformClick()
            Assert.Equal(250, frame.Dtm.Parameter("CONV_VOLUME_3").DoubleValue)
            ' a table of 30 points: the 29th volume is its own, the output function stays; the table goes to the device
            Dim csv30 As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".csv")
            File.WriteAllLines(csv30, New String() {"Level;Volume"}.Concat(Enumerable.Range(1, 30).Select(Function(i) i & ";" & 10 * i)).ToArray())
            driver.AnswerFile(csv30)
            CUserDriver.Find(Of Button)(panel, "ButtonImport").PerformClick()
            accept.PerformClick()
            Assert.Equal(New String() {"290", "1"}, New String() {frame.Dtm.Parameter("CONV_VOLUME_29").Value, frame.Dtm.Parameter("OUTPUT_FUNCTION").Value})
            frame.Dtm.WriteToDevice()
            CUserDriver.PumpUntil(Function() m_Device.Value("CONV_TABLE_SIZE") = "30" AndAlso m_Device.Value("CONV_VOLUME_29") = "290")
            File.Delete(csv30)
            ' deleting the table of a volume output warns and sets the output function to level
            frame.Dtm.Parameter("OUTPUT_FUNCTION").Value = "3"
            CUserDriver.Find(Of Button)(panel, "btn_DeleteTable").PerformClick()
            Assert.Contains("current output function", driver.Messages.Last())
            Assert.Equal("1", frame.Dtm.Parameter("OUTPUT_FUNCTION").Value)
            Assert.Equal("0", frame.Dtm.Parameter("CONV_TABLE_SIZE").Value)
            Assert.True(frame.Dtm.ClosePanel())
            ' the empty table is written with the rest
            frame.Dtm.WriteToDevice()
            CUserDriver.PumpUntil(Function() m_Device.Value("CONV_TABLE_SIZE") = "0" AndAlso m_Device.Value("OUTPUT_FUNCTION") = "1")
        End Using
    End Sub

End Class
