Imports System.Security.Cryptography
Imports System.Text
Imports System.IO
Imports DBOperation
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraNavBar
Imports DevExpress.XtraBars
Imports System.Windows.Forms
Imports DevExpress.XtraEditors.Controls


Partial Public Class frmOpenvault
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Public, like txtFileName, so code outside the form can read or set the path and file name
    ''' boxes.
    ''' </summary>
    Public WithEvents txtPath As DevExpress.XtraEditors.TextEdit
    ''' <summary>
    ''' Assigned a new TextEdit in InitializeComponent, which takes its size, position and text from
    ''' the form's resources and adds it to the form's Controls. Being WithEvents lets a Handles
    ''' clause anywhere in the partial class bind to its events without calling AddHandler.
    ''' </summary>
    Public WithEvents txtFileName As DevExpress.XtraEditors.TextEdit

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOpenvault))
        Me.lblName = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton()
        Me.lvdrfl = New System.Windows.Forms.ListView()
        Me.imgMainList = New System.Windows.Forms.ImageList(Me.components)
        Me.imgcmbDir = New DevExpress.XtraEditors.ImageComboBoxEdit()
        Me.NavBarControl1 = New DevExpress.XtraNavBar.NavBarControl()
        Me.navShortCut = New DevExpress.XtraNavBar.NavBarGroup()
        Me.imgShortCut1 = New System.Windows.Forms.ImageList(Me.components)
        Me.txtPath = New DevExpress.XtraEditors.TextEdit()
        Me.lblType = New System.Windows.Forms.Label()
        Me.btnUp = New DevExpress.XtraEditors.SimpleButton()
        Me.ImgSmall = New System.Windows.Forms.ImageList(Me.components)
        Me.btnNew = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCreateLink = New DevExpress.XtraEditors.SimpleButton()
        Me.btnList = New DevExpress.XtraEditors.SimpleButton()
        Me.btnDetails = New DevExpress.XtraEditors.SimpleButton()
        Me.trvDir = New DevExpress.XtraTreeList.TreeList()
        Me.trvDrawCol = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.trvIdCol = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.trvName = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.trvDrid = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.SEID = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.OWRID = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.lkupFileType = New DevExpress.XtraEditors.LookUpEdit()
        Me.txtFileName = New DevExpress.XtraEditors.TextEdit()
        Me.popMenuShortcut = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.btnAdd = New DevExpress.XtraBars.BarButtonItem()
        Me.btnRemove = New DevExpress.XtraBars.BarButtonItem()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.imgShortCut = New DevExpress.Utils.ImageCollection(Me.components)
        Me.pnlSpaceser = New DevExpress.XtraEditors.PanelControl()
        CType(Me.imgcmbDir.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NavBarControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPath.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trvDir, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lkupFileType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFileName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.popMenuShortcut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgShortCut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlSpaceser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSpaceser.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.Name = "btnOk"
        '
        'lvdrfl
        '
        Me.lvdrfl.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.lvdrfl, "lvdrfl")
        Me.lvdrfl.Name = "lvdrfl"
        Me.lvdrfl.ShowItemToolTips = True
        Me.lvdrfl.SmallImageList = Me.imgMainList
        Me.lvdrfl.UseCompatibleStateImageBehavior = False
        '
        'imgMainList
        '
        Me.imgMainList.ImageStream = CType(resources.GetObject("imgMainList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgMainList.TransparentColor = System.Drawing.Color.Transparent
        Me.imgMainList.Images.SetKeyName(0, "")
        Me.imgMainList.Images.SetKeyName(1, "Image.png")
        Me.imgMainList.Images.SetKeyName(2, "repository2.png")
        Me.imgMainList.Images.SetKeyName(3, "")
        Me.imgMainList.Images.SetKeyName(4, "drive_floppy_16.png")
        Me.imgMainList.Images.SetKeyName(5, "")
        Me.imgMainList.Images.SetKeyName(6, "")
        Me.imgMainList.Images.SetKeyName(7, "")
        Me.imgMainList.Images.SetKeyName(8, "")
        Me.imgMainList.Images.SetKeyName(9, "")
        Me.imgMainList.Images.SetKeyName(10, "")
        Me.imgMainList.Images.SetKeyName(11, "")
        Me.imgMainList.Images.SetKeyName(12, "my_documents.jpg")
        Me.imgMainList.Images.SetKeyName(13, "")
        Me.imgMainList.Images.SetKeyName(14, "")
        Me.imgMainList.Images.SetKeyName(15, "")
        Me.imgMainList.Images.SetKeyName(16, "")
        Me.imgMainList.Images.SetKeyName(17, "")
        Me.imgMainList.Images.SetKeyName(18, "repository2.png")
        Me.imgMainList.Images.SetKeyName(19, "")
        Me.imgMainList.Images.SetKeyName(20, "")
        Me.imgMainList.Images.SetKeyName(21, "greenock_FolderOpened_16.png")
        Me.imgMainList.Images.SetKeyName(22, "greenlock_FolderClosed_16.png")
        Me.imgMainList.Images.SetKeyName(23, "First.png")
        Me.imgMainList.Images.SetKeyName(24, "Plus.png")
        Me.imgMainList.Images.SetKeyName(25, "Previous.png")
        Me.imgMainList.Images.SetKeyName(26, "Up.png")
        Me.imgMainList.Images.SetKeyName(27, "Minus.png")
        '
        'imgcmbDir
        '
        resources.ApplyResources(Me.imgcmbDir, "imgcmbDir")
        Me.imgcmbDir.Name = "imgcmbDir"
        Me.imgcmbDir.Properties.Appearance.BackColor = CType(resources.GetObject("imgcmbDir.Properties.Appearance.BackColor"), System.Drawing.Color)
        Me.imgcmbDir.Properties.Appearance.Options.UseBackColor = True
        Me.imgcmbDir.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("imgcmbDir.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.imgcmbDir.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem(resources.GetString("imgcmbDir.Properties.Items"), resources.GetString("imgcmbDir.Properties.Items1"), CType(resources.GetObject("imgcmbDir.Properties.Items2"), Integer))})
        Me.imgcmbDir.Properties.ReadOnly = True
        '
        'NavBarControl1
        '
        Me.NavBarControl1.ActiveGroup = Me.navShortCut
        resources.ApplyResources(Me.NavBarControl1, "NavBarControl1")
        Me.NavBarControl1.BorderStyle = CType(3, DevExpress.XtraEditors.Controls.BorderStyles)
        Me.NavBarControl1.ContentButtonHint = Nothing
        Me.NavBarControl1.Groups.AddRange(New DevExpress.XtraNavBar.NavBarGroup() {Me.navShortCut})
        Me.NavBarControl1.HideGroupCaptions = True
        Me.NavBarControl1.Name = "NavBarControl1"
        Me.NavBarControl1.OptionsNavPane.ExpandedWidth = CType(resources.GetObject("resource.ExpandedWidth"), Integer)
        Me.NavBarControl1.PaintStyleKind = CType(2, DevExpress.XtraNavBar.NavBarViewKind)
        Me.NavBarControl1.View = New DevExpress.XtraNavBar.ViewInfo.Office3ViewInfoRegistrator()
        '
        'navShortCut
        '
        resources.ApplyResources(Me.navShortCut, "navShortCut")
        Me.navShortCut.Expanded = True
        Me.navShortCut.GroupStyle = CType(2, DevExpress.XtraNavBar.NavBarGroupStyle)
        Me.navShortCut.Name = "navShortCut"
        '
        'imgShortCut1
        '
        Me.imgShortCut1.ImageStream = CType(resources.GetObject("imgShortCut1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgShortCut1.TransparentColor = System.Drawing.Color.Transparent
        Me.imgShortCut1.Images.SetKeyName(0, "")
        Me.imgShortCut1.Images.SetKeyName(1, "")
        '
        'txtPath
        '
        resources.ApplyResources(Me.txtPath, "txtPath")
        Me.txtPath.Name = "txtPath"
        '
        'lblType
        '
        resources.ApplyResources(Me.lblType, "lblType")
        Me.lblType.Name = "lblType"
        '
        'btnUp
        '
        Me.btnUp.ImageIndex = 0
        Me.btnUp.ImageList = Me.ImgSmall
        resources.ApplyResources(Me.btnUp, "btnUp")
        Me.btnUp.Name = "btnUp"
        '
        'ImgSmall
        '
        Me.ImgSmall.ImageStream = CType(resources.GetObject("ImgSmall.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgSmall.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgSmall.Images.SetKeyName(0, "")
        Me.ImgSmall.Images.SetKeyName(1, "")
        Me.ImgSmall.Images.SetKeyName(2, "")
        Me.ImgSmall.Images.SetKeyName(3, "")
        Me.ImgSmall.Images.SetKeyName(4, "")
        Me.ImgSmall.Images.SetKeyName(5, "")
        '
        'btnNew
        '
        Me.btnNew.ImageIndex = 1
        Me.btnNew.ImageList = Me.ImgSmall
        resources.ApplyResources(Me.btnNew, "btnNew")
        Me.btnNew.Name = "btnNew"
        '
        'btnCreateLink
        '
        Me.btnCreateLink.ImageIndex = 2
        Me.btnCreateLink.ImageList = Me.ImgSmall
        resources.ApplyResources(Me.btnCreateLink, "btnCreateLink")
        Me.btnCreateLink.Name = "btnCreateLink"
        '
        'btnList
        '
        Me.btnList.ImageIndex = 4
        Me.btnList.ImageList = Me.ImgSmall
        resources.ApplyResources(Me.btnList, "btnList")
        Me.btnList.Name = "btnList"
        '
        'btnDetails
        '
        Me.btnDetails.ImageIndex = 5
        Me.btnDetails.ImageList = Me.ImgSmall
        resources.ApplyResources(Me.btnDetails, "btnDetails")
        Me.btnDetails.Name = "btnDetails"
        '
        'trvDir
        '
        Me.trvDir.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.trvDrawCol, Me.trvIdCol, Me.trvName, Me.trvDrid, Me.SEID, Me.OWRID})
        resources.ApplyResources(Me.trvDir, "trvDir")
        Me.trvDir.Name = "trvDir"
        Me.trvDir.OptionsSelection.InvertSelection = True
        Me.trvDir.OptionsView.ShowButtons = False
        Me.trvDir.OptionsView.ShowColumns = False
        Me.trvDir.OptionsView.ShowHorzLines = False
        Me.trvDir.OptionsView.ShowIndicator = False
        Me.trvDir.OptionsView.ShowVertLines = False
        Me.trvDir.TreeLineStyle = CType(1, DevExpress.XtraTreeList.LineStyle)
        '
        'trvDrawCol
        '
        Me.trvDrawCol.Name = "trvDrawCol"
        Me.trvDrawCol.OptionsColumn.AllowEdit = False
        resources.ApplyResources(Me.trvDrawCol, "trvDrawCol")
        '
        'trvIdCol
        '
        Me.trvIdCol.Name = "trvIdCol"
        Me.trvIdCol.OptionsColumn.AllowEdit = False
        '
        'trvName
        '
        Me.trvName.Name = "trvName"
        '
        'trvDrid
        '
        Me.trvDrid.Name = "trvDrid"
        '
        'SEID
        '
        Me.SEID.Name = "SEID"
        '
        'OWRID
        '
        Me.OWRID.Name = "OWRID"
        '
        'lkupFileType
        '
        resources.ApplyResources(Me.lkupFileType, "lkupFileType")
        Me.lkupFileType.Name = "lkupFileType"
        Me.lkupFileType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("lkupFileType.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.lkupFileType.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo(resources.GetString("lkupFileType.Properties.Columns"), resources.GetString("lkupFileType.Properties.Columns1"), CType(resources.GetObject("lkupFileType.Properties.Columns2"), Integer), CType(resources.GetObject("lkupFileType.Properties.Columns3"), DevExpress.Utils.FormatType), resources.GetString("lkupFileType.Properties.Columns4"), CType(resources.GetObject("lkupFileType.Properties.Columns5"), Boolean), CType(resources.GetObject("lkupFileType.Properties.Columns6"), DevExpress.Utils.HorzAlignment)), New DevExpress.XtraEditors.Controls.LookUpColumnInfo(resources.GetString("lkupFileType.Properties.Columns7"), resources.GetString("lkupFileType.Properties.Columns8"))})
        Me.lkupFileType.Properties.NullText = resources.GetString("lkupFileType.Properties.NullText")
        '
        'txtFileName
        '
        resources.ApplyResources(Me.txtFileName, "txtFileName")
        Me.txtFileName.Name = "txtFileName"
        '
        'popMenuShortcut
        '
        Me.popMenuShortcut.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.btnAdd), New DevExpress.XtraBars.LinkPersistInfo(Me.btnRemove)})
        Me.popMenuShortcut.Manager = Me.BarManager1
        Me.popMenuShortcut.Name = "popMenuShortcut"
        '
        'btnAdd
        '
        resources.ApplyResources(Me.btnAdd, "btnAdd")
        Me.btnAdd.Id = 0
        Me.btnAdd.Name = "btnAdd"
        '
        'btnRemove
        '
        resources.ApplyResources(Me.btnRemove, "btnRemove")
        Me.btnRemove.Id = 1
        Me.btnRemove.Name = "btnRemove"
        '
        'BarManager1
        '
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.btnAdd, Me.btnRemove})
        Me.BarManager1.MaxItemId = 2
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        resources.ApplyResources(Me.barDockControlTop, "barDockControlTop")
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        resources.ApplyResources(Me.barDockControlBottom, "barDockControlBottom")
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        resources.ApplyResources(Me.barDockControlLeft, "barDockControlLeft")
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        resources.ApplyResources(Me.barDockControlRight, "barDockControlRight")
        '
        'imgShortCut
        '
        resources.ApplyResources(Me.imgShortCut, "imgShortCut")
        Me.imgShortCut.ImageStream = CType(resources.GetObject("imgShortCut.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        '
        'pnlSpaceser
        '
        resources.ApplyResources(Me.pnlSpaceser, "pnlSpaceser")
        Me.pnlSpaceser.Controls.Add(Me.lvdrfl)
        Me.pnlSpaceser.Name = "pnlSpaceser"
        '
        'frmOpenvault
        '
        Me.AcceptButton = Me.btnOk
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.trvDir)
        Me.Controls.Add(Me.txtFileName)
        Me.Controls.Add(Me.pnlSpaceser)
        Me.Controls.Add(Me.lkupFileType)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.txtPath)
        Me.Controls.Add(Me.NavBarControl1)
        Me.Controls.Add(Me.imgcmbDir)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.btnCreateLink)
        Me.Controls.Add(Me.btnList)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.btnDetails)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.LookAndFeel.UseDefaultLookAndFeel = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOpenvault"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        CType(Me.imgcmbDir.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NavBarControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPath.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trvDir, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lkupFileType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFileName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.popMenuShortcut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgShortCut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlSpaceser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSpaceser.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub


    ''' <summary>
    ''' Decrypts Base64 text with a key derived from the passphrase and salt. keySize is in bits, so
    ''' 256 yields 32 key bytes. The ASCII bytes of initVector must match the Rijndael block size,
    ''' 16 bytes by default, or creating the decryptor throws.
    ''' </summary>
    Public Function Decrypt(ByVal cipherText As String, _
                         ByVal passPhrase As String, _
                         ByVal saltValue As String, _
                         ByVal hashAlgorithm As String, _
                         ByVal passwordIterations As Integer, _
                         ByVal initVector As String, _
                         ByVal keySize As Integer) As String

        ' Any failure, such as bad Base64, a wrong key or bad padding, lands in the Catch. The
        ' function then returns Nothing, because Decrypt is never assigned.
        Try
            ' Convert strings defining encryption key characteristics.
            Dim saltValueBytes As Byte() = Encoding.ASCII.GetBytes(saltValue)

            ' Convert our ciphertext into a byte array.
            Dim cipherTextBytes As Byte() = Convert.FromBase64String(cipherText)

            ' First, we must create a password, from which the key will be 
            ' derived. This password will be generated from the specified 
            ' passphrase and salt value. The password will be created using
            ' the specified hash algorithm. Password creation can be done in
            ' several iterations.
            Dim password As New PasswordDeriveBytes(passPhrase, _
                                                    saltValueBytes, _
                                                    hashAlgorithm, _
                                                    passwordIterations)

            ' Use the password to generate pseudo-random bytes for the encryption
            ' key. Specify the size of the key in bytes (instead of bits).
            Dim keyBytes As Byte() = password.GetBytes(CInt(keySize / 8))

            ' Create uninitialized Rijndael encryption object.
            Dim symmetricKey As New RijndaelManaged()

            ' It is reasonable to set encryption mode to Cipher Block Chaining
            ' (CBC). Use default options for other symmetric key parameters.
            symmetricKey.Mode = CipherMode.CBC

            ' Generate decryptor from the existing key bytes and initialization 
            ' vector. Key size will be defined based on the number of the key 
            ' bytes.
            Using decryptor As ICryptoTransform = symmetricKey.CreateDecryptor(keyBytes, Encoding.ASCII.GetBytes(initVector))

            ' Define memory stream which will be used to hold encrypted data.
            Using memoryStream As New MemoryStream(cipherTextBytes)

            ' Define the cryptographic stream used to read the decrypted data.
            Using cryptoStream As New CryptoStream(memoryStream, _
                                                 decryptor, _
                                                 CryptoStreamMode.Read)

            ' Since at this point we don't know what the size of decrypted data
            ' will be, allocate the buffer long enough to hold ciphertext;
            ' plaintext is never longer than ciphertext.
            Dim plainTextBytes As Byte() = New Byte(cipherTextBytes.Length) {}

            ' Start decrypting.
            Dim decryptedByteCount As Integer = cryptoStream.Read(plainTextBytes, _
                                                                  0, _
                                                                  plainTextBytes.Length)

            ' Close both streams.
            memoryStream.Close()
            ' Both streams are closed only after the single Read call, because decryptedByteCount
            ' already holds what was decrypted. The Using blocks dispose them again on exit, which
            ' Close allows. The buffer read into was made with New Byte(cipherTextBytes.Length),
            ' and a VB array bound is the top index, so it has one byte to spare: 32 cipher bytes
            ' give a 33-byte buffer. Only the first decryptedByteCount bytes are decoded as UTF-8
            ' below.
            cryptoStream.Close()

            ' Convert decrypted data into a string. 
            Dim plainText As String = Encoding.UTF8.GetString(plainTextBytes, _
                                                              0, _
                                                              decryptedByteCount)

            ' Return decrypted string.
            Decrypt = plainText
            End Using
            End Using
            End Using
        Catch ex As Exception
            ' Logging comes first and does not depend on show_error, so every caught failure is
            ' recorded, with type, message and stack trace from ex.ToString. After the Catch the
            ' caller gets Nothing, not an exception, so it must test the result before using it.
            DVCommon.ModMain.WriteLog(ex.ToString)
            ' The full exception text reaches the user only when show_error is set. It is logged
            ' either way.
            If DVCommon.ModMain.show_error = True Then
                ' MessageBox.Show is modal, so Decrypt does not return to its caller until the
                ' user closes the box. With show_error off, the failure is silent to the user and
                ' shows up only in the log and the Nothing result.
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function


End Class
