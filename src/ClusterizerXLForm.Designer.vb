<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ClusterizerXLForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ClusterizerXLForm))
        Me.TabControlClusterizer = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.LabelClusters = New System.Windows.Forms.Label()
        Me.NumericUpDownClusters = New System.Windows.Forms.NumericUpDown()
        Me.LabelDataOutputs = New System.Windows.Forms.Label()
        Me.LabelDataInputs = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.MainLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.LeftPanel = New System.Windows.Forms.Panel()
        Me.LabelStartLearningRate = New System.Windows.Forms.Label()
        Me.NumericUpDownStartLearningRate = New System.Windows.Forms.NumericUpDown()
        Me.LabelInitialWeights = New System.Windows.Forms.Label()
        Me.NumericUpDownInitialWeights = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDownEpochs = New System.Windows.Forms.NumericUpDown()
        Me.LabelEpochs = New System.Windows.Forms.Label()
        Me.RightPanel = New System.Windows.Forms.Panel()
        Me.ComboBoxActivationFunction = New System.Windows.Forms.ComboBox()
        Me.LabelActivationFunction = New System.Windows.Forms.Label()
        Me.LabelStartLearningRadius = New System.Windows.Forms.Label()
        Me.CheckBoxDrawCharts = New System.Windows.Forms.CheckBox()
        Me.NumericUpDownStartLearningRadius = New System.Windows.Forms.NumericUpDown()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.CheckBoxSaveRangeValues = New System.Windows.Forms.CheckBox()
        Me.ButtonRestoreDefaults = New System.Windows.Forms.Button()
        Me.CheckBoxSaveSettings = New System.Windows.Forms.CheckBox()
        Me.lblLanguage = New System.Windows.Forms.Label()
        Me.ComboBoxLanguage = New System.Windows.Forms.ComboBox()
        Me.ButtonClusterize = New System.Windows.Forms.Button()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.ValidationErrors = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ContextHelp = New System.Windows.Forms.HelpProvider()
        Me.OutputRangeEditor = New MyRefEditControl.MyRefEditControl()
        Me.InputRangeEditor = New MyRefEditControl.MyRefEditControl()
        Me.TabControlClusterizer.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.NumericUpDownClusters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.MainLayout.SuspendLayout()
        Me.LeftPanel.SuspendLayout()
        CType(Me.NumericUpDownStartLearningRate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownInitialWeights, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownEpochs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RightPanel.SuspendLayout()
        CType(Me.NumericUpDownStartLearningRadius, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControlClusterizer
        '
        resources.ApplyResources(Me.TabControlClusterizer, "TabControlClusterizer")
        Me.TabControlClusterizer.Controls.Add(Me.TabPage1)
        Me.TabControlClusterizer.Controls.Add(Me.TabPage2)
        Me.TabControlClusterizer.Controls.Add(Me.TabPage3)
        Me.TabControlClusterizer.Name = "TabControlClusterizer"
        Me.TabControlClusterizer.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.InputRangeEditor)
        Me.TabPage1.Controls.Add(Me.OutputRangeEditor)
        Me.TabPage1.Controls.Add(Me.LabelClusters)
        Me.TabPage1.Controls.Add(Me.NumericUpDownClusters)
        Me.TabPage1.Controls.Add(Me.LabelDataOutputs)
        Me.TabPage1.Controls.Add(Me.LabelDataInputs)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'LabelClusters
        '
        resources.ApplyResources(Me.LabelClusters, "LabelClusters")
        Me.LabelClusters.Name = "LabelClusters"
        '
        'NumericUpDownClusters
        '
        resources.ApplyResources(Me.NumericUpDownClusters, "NumericUpDownClusters")
        Me.NumericUpDownClusters.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDownClusters.Name = "NumericUpDownClusters"
        Me.NumericUpDownClusters.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'LabelDataOutputs
        '
        resources.ApplyResources(Me.LabelDataOutputs, "LabelDataOutputs")
        Me.LabelDataOutputs.Name = "LabelDataOutputs"
        '
        'LabelDataInputs
        '
        resources.ApplyResources(Me.LabelDataInputs, "LabelDataInputs")
        Me.LabelDataInputs.Name = "LabelDataInputs"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.MainLayout)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'MainLayout
        '
        resources.ApplyResources(Me.MainLayout, "TableLayoutPanel1")
        Me.MainLayout.Controls.Add(Me.LeftPanel, 0, 0)
        Me.MainLayout.Controls.Add(Me.RightPanel, 1, 0)
        Me.MainLayout.Name = "TableLayoutPanel1"
        '
        'LeftPanel
        '
        Me.LeftPanel.Controls.Add(Me.LabelStartLearningRate)
        Me.LeftPanel.Controls.Add(Me.NumericUpDownStartLearningRate)
        Me.LeftPanel.Controls.Add(Me.LabelInitialWeights)
        Me.LeftPanel.Controls.Add(Me.NumericUpDownInitialWeights)
        Me.LeftPanel.Controls.Add(Me.NumericUpDownEpochs)
        Me.LeftPanel.Controls.Add(Me.LabelEpochs)
        resources.ApplyResources(Me.LeftPanel, "Panel1")
        Me.LeftPanel.Name = "Panel1"
        '
        'LabelStartLearningRate
        '
        resources.ApplyResources(Me.LabelStartLearningRate, "LabelSrartLearningRate")
        Me.LabelStartLearningRate.Name = "LabelSrartLearningRate"
        '
        'NumericUpDownStartLearningRate
        '
        resources.ApplyResources(Me.NumericUpDownStartLearningRate, "NumericUpDownSrartLearningRate")
        Me.NumericUpDownStartLearningRate.DecimalPlaces = 2
        Me.NumericUpDownStartLearningRate.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDownStartLearningRate.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownStartLearningRate.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDownStartLearningRate.Name = "NumericUpDownSrartLearningRate"
        Me.NumericUpDownStartLearningRate.Value = New Decimal(New Integer() {5, 0, 0, 65536})
        '
        'LabelInitialWeights
        '
        resources.ApplyResources(Me.LabelInitialWeights, "LabelInitialWeights")
        Me.LabelInitialWeights.Name = "LabelInitialWeights"
        '
        'NumericUpDownInitialWeights
        '
        resources.ApplyResources(Me.NumericUpDownInitialWeights, "NumericUpDownInitialWeights")
        Me.NumericUpDownInitialWeights.DecimalPlaces = 2
        Me.NumericUpDownInitialWeights.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDownInitialWeights.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownInitialWeights.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDownInitialWeights.Name = "NumericUpDownInitialWeights"
        Me.NumericUpDownInitialWeights.Value = New Decimal(New Integer() {3, 0, 0, 65536})
        '
        'NumericUpDownEpochs
        '
        resources.ApplyResources(Me.NumericUpDownEpochs, "NumericUpDownEpochs")
        Me.NumericUpDownEpochs.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumericUpDownEpochs.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDownEpochs.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumericUpDownEpochs.Name = "NumericUpDownEpochs"
        Me.NumericUpDownEpochs.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'LabelEpochs
        '
        resources.ApplyResources(Me.LabelEpochs, "LabelEpochs")
        Me.LabelEpochs.Name = "LabelEpochs"
        '
        'RightPanel
        '
        Me.RightPanel.Controls.Add(Me.ComboBoxActivationFunction)
        Me.RightPanel.Controls.Add(Me.LabelActivationFunction)
        Me.RightPanel.Controls.Add(Me.LabelStartLearningRadius)
        Me.RightPanel.Controls.Add(Me.CheckBoxDrawCharts)
        Me.RightPanel.Controls.Add(Me.NumericUpDownStartLearningRadius)
        resources.ApplyResources(Me.RightPanel, "Panel2")
        Me.RightPanel.Name = "Panel2"
        '
        'ComboBoxActivationFunction
        '
        resources.ApplyResources(Me.ComboBoxActivationFunction, "ComboBoxActivationFunction")
        Me.ComboBoxActivationFunction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxActivationFunction.FormattingEnabled = True
        Me.ComboBoxActivationFunction.Items.AddRange(New Object() {resources.GetString("ComboBoxActivationFunction.Items"), resources.GetString("ComboBoxActivationFunction.Items1"), resources.GetString("ComboBoxActivationFunction.Items2"), resources.GetString("ComboBoxActivationFunction.Items3")})
        Me.ComboBoxActivationFunction.Name = "ComboBoxActivationFunction"
        '
        'LabelActivationFunction
        '
        resources.ApplyResources(Me.LabelActivationFunction, "LabelActivationFunction")
        Me.LabelActivationFunction.Name = "LabelActivationFunction"
        '
        'LabelStartLearningRadius
        '
        resources.ApplyResources(Me.LabelStartLearningRadius, "LabelStartLearningRadius")
        Me.LabelStartLearningRadius.Name = "LabelStartLearningRadius"
        '
        'CheckBoxDrawCharts
        '
        resources.ApplyResources(Me.CheckBoxDrawCharts, "CheckBoxDrawCharts")
        Me.CheckBoxDrawCharts.Name = "CheckBoxDrawCharts"
        Me.CheckBoxDrawCharts.UseVisualStyleBackColor = True
        '
        'NumericUpDownStartLearningRadius
        '
        resources.ApplyResources(Me.NumericUpDownStartLearningRadius, "NumericUpDownStartLearningRadius")
        Me.NumericUpDownStartLearningRadius.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDownStartLearningRadius.Name = "NumericUpDownStartLearningRadius"
        Me.NumericUpDownStartLearningRadius.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.CheckBoxSaveRangeValues)
        Me.TabPage3.Controls.Add(Me.ButtonRestoreDefaults)
        Me.TabPage3.Controls.Add(Me.CheckBoxSaveSettings)
        Me.TabPage3.Controls.Add(Me.lblLanguage)
        Me.TabPage3.Controls.Add(Me.ComboBoxLanguage)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'CheckBoxSaveRangeValues
        '
        resources.ApplyResources(Me.CheckBoxSaveRangeValues, "chboxSaveRangeValues")
        Me.CheckBoxSaveRangeValues.Name = "chboxSaveRangeValues"
        Me.CheckBoxSaveRangeValues.UseVisualStyleBackColor = True
        '
        'ButtonRestoreDefaults
        '
        resources.ApplyResources(Me.ButtonRestoreDefaults, "btnRestoreDefaultSettings")
        Me.ButtonRestoreDefaults.Name = "btnRestoreDefaultSettings"
        Me.ButtonRestoreDefaults.UseVisualStyleBackColor = True
        '
        'CheckBoxSaveSettings
        '
        resources.ApplyResources(Me.CheckBoxSaveSettings, "chboxSaveSettings")
        Me.CheckBoxSaveSettings.Name = "chboxSaveSettings"
        Me.CheckBoxSaveSettings.UseVisualStyleBackColor = True
        '
        'lblLanguage
        '
        resources.ApplyResources(Me.lblLanguage, "lblLanguage")
        Me.lblLanguage.Name = "lblLanguage"
        '
        'ComboBoxLanguage
        '
        resources.ApplyResources(Me.ComboBoxLanguage, "cboxLanguage")
        Me.ComboBoxLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLanguage.FormattingEnabled = True
        Me.ComboBoxLanguage.Name = "cboxLanguage"
        '
        'ButtonClusterize
        '
        resources.ApplyResources(Me.ButtonClusterize, "ButtonClusterize")
        Me.ButtonClusterize.Name = "ButtonClusterize"
        Me.ButtonClusterize.UseVisualStyleBackColor = True
        '
        'ButtonClose
        '
        resources.ApplyResources(Me.ButtonClose, "ButtonClose")
        Me.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'ValidationErrors
        '
        Me.ValidationErrors.ContainerControl = Me
        '
        'ContextHelp
        '
        resources.ApplyResources(Me.ContextHelp, "HelpProvider")
        '
        'OutputRangeEditor
        '
        resources.ApplyResources(Me.OutputRangeEditor, "Excel2010RefEditOutputs")
        Me.OutputRangeEditor.ExcelConnection = Nothing
        Me.OutputRangeEditor.Name = "Excel2010RefEditOutputs"
        Me.OutputRangeEditor.RangeWithSheetName = False
        Me.OutputRangeEditor.RefEditParentForm = Nothing
        Me.OutputRangeEditor.RefEditValue = ""
        '
        'InputRangeEditor
        '
        resources.ApplyResources(Me.InputRangeEditor, "Excel2010RefEditInputs")
        Me.InputRangeEditor.ExcelConnection = Nothing
        Me.InputRangeEditor.Name = "Excel2010RefEditInputs"
        Me.InputRangeEditor.RangeWithSheetName = False
        Me.InputRangeEditor.RefEditParentForm = Nothing
        Me.InputRangeEditor.RefEditValue = ""
        '
        'ClusterizerXLForm
        '
        Me.AcceptButton = Me.ButtonClusterize
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonClose
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.ButtonClusterize)
        Me.Controls.Add(Me.TabControlClusterizer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "ClusterizerXLForm"
        Me.TopMost = True
        Me.TabControlClusterizer.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.NumericUpDownClusters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.MainLayout.ResumeLayout(False)
        Me.LeftPanel.ResumeLayout(False)
        Me.LeftPanel.PerformLayout()
        CType(Me.NumericUpDownStartLearningRate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownInitialWeights, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownEpochs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RightPanel.ResumeLayout(False)
        Me.RightPanel.PerformLayout()
        CType(Me.NumericUpDownStartLearningRadius, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControlClusterizer As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ButtonClusterize As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents LabelDataOutputs As System.Windows.Forms.Label
    Friend WithEvents LabelDataInputs As System.Windows.Forms.Label
    Friend WithEvents LabelClusters As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownClusters As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBoxDrawCharts As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDownStartLearningRadius As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelStartLearningRadius As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownEpochs As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelEpochs As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownInitialWeights As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelInitialWeights As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownStartLearningRate As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelStartLearningRate As System.Windows.Forms.Label
    Friend WithEvents ValidationErrors As System.Windows.Forms.ErrorProvider
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents CheckBoxSaveSettings As System.Windows.Forms.CheckBox
    Friend WithEvents lblLanguage As System.Windows.Forms.Label
    Friend WithEvents ComboBoxLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonRestoreDefaults As System.Windows.Forms.Button
    Friend WithEvents CheckBoxSaveRangeValues As System.Windows.Forms.CheckBox
    Friend WithEvents MainLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LeftPanel As System.Windows.Forms.Panel
    Friend WithEvents RightPanel As System.Windows.Forms.Panel
    Friend WithEvents ComboBoxActivationFunction As System.Windows.Forms.ComboBox
    Friend WithEvents LabelActivationFunction As System.Windows.Forms.Label
    Friend WithEvents ContextHelp As System.Windows.Forms.HelpProvider
    Friend WithEvents OutputRangeEditor As MyRefEditControl.MyRefEditControl
    Friend WithEvents InputRangeEditor As MyRefEditControl.MyRefEditControl
End Class
