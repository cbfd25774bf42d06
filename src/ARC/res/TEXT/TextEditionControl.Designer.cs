using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ARC.res.TEXT {
  partial class TextEditionControl {
    /// <summary> 
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.IContainer components = null;

    /// <summary> 
    /// Clean up any resources being used.
    /// </summary>
    /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    protected override void Dispose(bool disposing) {
      if (disposing && (components != null)) {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    #region Component Designer generated code

    private void InitializeComponent() {
      MainContainer = new SplitContainer();
      InputTextBox = new RichTextBox();
      ButtonColorInsert = new Button();
      ButtonFind = new Button();
      ButtonZoomM = new Button();
      ButtonReplace = new Button();
      ButtonZoom = new Button();
      ContainerEditor = new SplitContainer();
      LabelInfo = new Label();
      ButtonDiscard = new Button();
      ButtonSaveChanges = new Button();
      ((ISupportInitialize)MainContainer).BeginInit();
      MainContainer.Panel1.SuspendLayout();
      MainContainer.Panel2.SuspendLayout();
      MainContainer.SuspendLayout();
      ((ISupportInitialize)ContainerEditor).BeginInit();
      ContainerEditor.Panel1.SuspendLayout();
      ContainerEditor.Panel2.SuspendLayout();
      ContainerEditor.SuspendLayout();
      SuspendLayout();
      // 
      // MainContainer
      // 
      MainContainer.Dock = DockStyle.Fill;
      MainContainer.FixedPanel = FixedPanel.Panel2;
      MainContainer.Location = new Point(0, 0);
      MainContainer.Name = "MainContainer";
      // 
      // MainContainer.Panel1
      // 
      MainContainer.Panel1.Controls.Add(InputTextBox);
      // 
      // MainContainer.Panel2
      // 
      MainContainer.Panel2.Controls.Add(ButtonColorInsert);
      MainContainer.Panel2.Controls.Add(ButtonFind);
      MainContainer.Panel2.Controls.Add(ButtonZoomM);
      MainContainer.Panel2.Controls.Add(ButtonReplace);
      MainContainer.Panel2.Controls.Add(ButtonZoom);
      MainContainer.Size = new Size(451, 302);
      MainContainer.SplitterDistance = 400;
      MainContainer.TabIndex = 8;
      // 
      // InputTextBox
      // 
      InputTextBox.BackColor = Color.FromArgb(20, 20, 20);
      InputTextBox.BorderStyle = BorderStyle.None;
      InputTextBox.Dock = DockStyle.Fill;
      InputTextBox.Font = new Font("Courier New", 8.25F, FontStyle.Regular, GraphicsUnit.Point);
      InputTextBox.ForeColor = Color.FromArgb(200, 200, 200);
      InputTextBox.Location = new Point(0, 0);
      InputTextBox.Name = "InputTextBox";
      InputTextBox.Size = new Size(400, 302);
      InputTextBox.TabIndex = 0;
      InputTextBox.Text = "DebugTestingTipoString";
      InputTextBox.TextChanged += InputTextBox_TextChanged;
      InputTextBox.MouseMove += InputTextBox_MouseMove;
      // 
      // ButtonColorInsert
      // 
      ButtonColorInsert.BackColor = Color.DimGray;
      ButtonColorInsert.BackgroundImageLayout = ImageLayout.Zoom;
      ButtonColorInsert.FlatStyle = FlatStyle.Flat;
      ButtonColorInsert.Font = new Font("Segoe UI Symbol", 12F, FontStyle.Bold, GraphicsUnit.Point);
      ButtonColorInsert.ForeColor = Color.FromArgb(200, 200, 200);
      ButtonColorInsert.ImageAlign = ContentAlignment.MiddleLeft;
      ButtonColorInsert.Location = new Point(7, 150);
      ButtonColorInsert.Name = "ButtonColorInsert";
      ButtonColorInsert.Size = new Size(33, 30);
      ButtonColorInsert.TabIndex = 8;
      ButtonColorInsert.Text = "§";
      ButtonColorInsert.UseVisualStyleBackColor = false;
      ButtonColorInsert.Click += ButtonColorInsert_Click;
      // 
      // ButtonFind
      // 
      ButtonFind.BackColor = Color.DimGray;
      ButtonFind.BackgroundImageLayout = ImageLayout.Zoom;
      ButtonFind.FlatStyle = FlatStyle.Flat;
      ButtonFind.Font = new Font("Segoe UI Symbol", 12F, FontStyle.Bold, GraphicsUnit.Point);
      ButtonFind.ForeColor = Color.FromArgb(200, 200, 200);
      ButtonFind.ImageAlign = ContentAlignment.MiddleLeft;
      ButtonFind.Location = new Point(7, 114);
      ButtonFind.Name = "ButtonFind";
      ButtonFind.Size = new Size(33, 30);
      ButtonFind.TabIndex = 7;
      ButtonFind.Text = "🔍";
      ButtonFind.UseVisualStyleBackColor = false;
      ButtonFind.Click += ButtonFind_Click;
      // 
      // ButtonZoomM
      // 
      ButtonZoomM.BackColor = Color.DimGray;
      ButtonZoomM.BackgroundImageLayout = ImageLayout.Zoom;
      ButtonZoomM.FlatStyle = FlatStyle.Flat;
      ButtonZoomM.Font = new Font("Segoe UI Symbol", 12F, FontStyle.Bold, GraphicsUnit.Point);
      ButtonZoomM.ForeColor = Color.FromArgb(200, 200, 200);
      ButtonZoomM.ImageAlign = ContentAlignment.MiddleLeft;
      ButtonZoomM.Location = new Point(7, 42);
      ButtonZoomM.Name = "ButtonZoomM";
      ButtonZoomM.Size = new Size(33, 30);
      ButtonZoomM.TabIndex = 5;
      ButtonZoomM.Text = "➖";
      ButtonZoomM.UseVisualStyleBackColor = false;
      ButtonZoomM.Click += ButtonZoomMinus_Click;
      // 
      // ButtonReplace
      // 
      ButtonReplace.BackColor = Color.DimGray;
      ButtonReplace.BackgroundImageLayout = ImageLayout.Zoom;
      ButtonReplace.FlatStyle = FlatStyle.Flat;
      ButtonReplace.Font = new Font("Segoe UI Symbol", 12F, FontStyle.Bold, GraphicsUnit.Point);
      ButtonReplace.ForeColor = Color.FromArgb(200, 200, 200);
      ButtonReplace.ImageAlign = ContentAlignment.MiddleLeft;
      ButtonReplace.Location = new Point(7, 78);
      ButtonReplace.Name = "ButtonReplace";
      ButtonReplace.Size = new Size(33, 30);
      ButtonReplace.TabIndex = 6;
      ButtonReplace.Text = "💱";
      ButtonReplace.UseVisualStyleBackColor = false;
      ButtonReplace.Click += ButtonReplace_Click;
      // 
      // ButtonZoom
      // 
      ButtonZoom.BackColor = Color.DimGray;
      ButtonZoom.BackgroundImageLayout = ImageLayout.Zoom;
      ButtonZoom.FlatStyle = FlatStyle.Flat;
      ButtonZoom.Font = new Font("Segoe UI Symbol", 12F, FontStyle.Bold, GraphicsUnit.Point);
      ButtonZoom.ForeColor = Color.FromArgb(200, 200, 200);
      ButtonZoom.ImageAlign = ContentAlignment.MiddleLeft;
      ButtonZoom.Location = new Point(7, 6);
      ButtonZoom.Name = "ButtonZoom";
      ButtonZoom.Size = new Size(33, 30);
      ButtonZoom.TabIndex = 4;
      ButtonZoom.Text = "➕";
      ButtonZoom.UseVisualStyleBackColor = false;
      ButtonZoom.Click += ButtonZoom_Click;
      // 
      // ContainerEditor
      // 
      ContainerEditor.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      ContainerEditor.FixedPanel = FixedPanel.Panel2;
      ContainerEditor.Location = new Point(3, 0);
      ContainerEditor.Name = "ContainerEditor";
      ContainerEditor.Orientation = Orientation.Horizontal;
      // 
      // ContainerEditor.Panel1
      // 
      ContainerEditor.Panel1.Controls.Add(MainContainer);
      // 
      // ContainerEditor.Panel2
      // 
      ContainerEditor.Panel2.Controls.Add(LabelInfo);
      ContainerEditor.Panel2.Controls.Add(ButtonDiscard);
      ContainerEditor.Panel2.Controls.Add(ButtonSaveChanges);
      ContainerEditor.Size = new Size(451, 352);
      ContainerEditor.SplitterDistance = 302;
      ContainerEditor.TabIndex = 9;
      // 
      // LabelInfo
      // 
      LabelInfo.BorderStyle = BorderStyle.FixedSingle;
      LabelInfo.Font = new Font("Courier New", 8.25F);
      LabelInfo.ForeColor = Color.White;
      LabelInfo.Location = new Point(5, 0);
      LabelInfo.Name = "LabelInfo";
      LabelInfo.Size = new Size(176, 38);
      LabelInfo.TabIndex = 11;
      LabelInfo.Text = "Index:0, SelLength:0\r\nLength:0, B: 0b";
      // 
      // ButtonDiscard
      // 
      ButtonDiscard.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
      ButtonDiscard.BackColor = Color.DimGray;
      ButtonDiscard.BackgroundImageLayout = ImageLayout.Zoom;
      ButtonDiscard.FlatStyle = FlatStyle.Flat;
      ButtonDiscard.Font = new Font("Segoe UI Semibold", 12F, FontStyle.Bold | FontStyle.Italic, GraphicsUnit.Point);
      ButtonDiscard.ForeColor = Color.FromArgb(200, 200, 200);
      ButtonDiscard.ImageAlign = ContentAlignment.MiddleLeft;
      ButtonDiscard.Location = new Point(186, 8);
      ButtonDiscard.Name = "ButtonDiscard";
      ButtonDiscard.Size = new Size(102, 30);
      ButtonDiscard.TabIndex = 10;
      ButtonDiscard.Text = "Discard";
      ButtonDiscard.UseVisualStyleBackColor = false;
      ButtonDiscard.Click += ButtonDiscard_Click;
      // 
      // ButtonSaveChanges
      // 
      ButtonSaveChanges.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
      ButtonSaveChanges.BackColor = Color.DimGray;
      ButtonSaveChanges.BackgroundImageLayout = ImageLayout.Zoom;
      ButtonSaveChanges.FlatStyle = FlatStyle.Flat;
      ButtonSaveChanges.Font = new Font("Segoe UI Semibold", 12F, FontStyle.Bold | FontStyle.Italic, GraphicsUnit.Point);
      ButtonSaveChanges.ForeColor = Color.FromArgb(200, 200, 200);
      ButtonSaveChanges.ImageAlign = ContentAlignment.MiddleLeft;
      ButtonSaveChanges.Location = new Point(294, 8);
      ButtonSaveChanges.Name = "ButtonSaveChanges";
      ButtonSaveChanges.Size = new Size(150, 30);
      ButtonSaveChanges.TabIndex = 9;
      ButtonSaveChanges.Text = "Save Changes";
      ButtonSaveChanges.UseVisualStyleBackColor = false;
      ButtonSaveChanges.Click += ButtonSaveChanges_Click;
      // 
      // TextEditionControl
      // 
      AutoScaleDimensions = new SizeF(6F, 13F);
      AutoScaleMode = AutoScaleMode.Font;
      BackColor = Color.FromArgb(32, 32, 32);
      BorderStyle = BorderStyle.FixedSingle;
      Controls.Add(ContainerEditor);
      Name = "TextEditionControl";
      Size = new Size(457, 355);
      MainContainer.Panel1.ResumeLayout(false);
      MainContainer.Panel2.ResumeLayout(false);
      ((ISupportInitialize)MainContainer).EndInit();
      MainContainer.ResumeLayout(false);
      ContainerEditor.Panel1.ResumeLayout(false);
      ContainerEditor.Panel2.ResumeLayout(false);
      ((ISupportInitialize)ContainerEditor).EndInit();
      ContainerEditor.ResumeLayout(false);
      ResumeLayout(false);
    }
    private SplitContainer MainContainer;
    private Button ButtonColorInsert;
    private Button ButtonFind;
    private Button ButtonZoomM;
    private Button ButtonReplace;
    private Button ButtonZoom;
    internal RichTextBox InputTextBox;
    private SplitContainer ContainerEditor;
    private Button ButtonDiscard;
    private Button ButtonSaveChanges;
    private Label LabelInfo;

    #endregion
  }
}
