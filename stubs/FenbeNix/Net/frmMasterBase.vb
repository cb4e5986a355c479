' Stand-in for the maker's framework (FenbeNix.Net): the chrome shared by the master forms (header "top bits" and button bar).
Namespace FenbeNix.Net

    ''' <summary>
    ''' Header docked at the top (caption, comment, comments button, logos) and a button bar docked at the bottom.
    ''' Derived designers place their own controls from y = 50 (header shown) or y = 12 (header hidden) and
    ''' bring them to the front with Controls.SetChildIndex(ctl, 0).
    ''' </summary>
    Public Class frmMasterBase
        Inherits Form

#Region "Declarations"

        Private ReadOnly pnlTop As New Panel
        Private ReadOnly lblCaption As New Label
        Private ReadOnly lblComment As New Label
        Private ReadOnly btnComments As New Button
        Private ReadOnly picFenbeNixLogo As New PictureBox
        Private ReadOnly picMelvizaLogo As New PictureBox
        Private ReadOnly pnlBottom As New Panel
        Private ReadOnly flpButtons As New FlowLayoutPanel
        Private ReadOnly tipComment As New ToolTip

        Private mblnTopBitsVisible As Boolean = True
        Private mblnFenbeNixLogoVisible As Boolean
        Private mblnMelvizaLogoVisible As Boolean
        Private mblnCommentsButtonAlwaysHidden As Boolean
        Private mblnCommentButtonVisible As Boolean = True

#End Region

#Region "Construction"

        Public Sub New()
            SuspendLayout()
            Font = New Font("Microsoft Sans Serif", 8.25!)
            pnlTop.Name = "pnlTop"
            pnlTop.Dock = DockStyle.Top
            pnlTop.Height = 46
            pnlTop.BackColor = Color.White
            lblCaption.Name = "lblCaption"
            lblCaption.Font = New Font(Font, FontStyle.Bold)
            lblCaption.SetBounds(8, 3, 400, 15)
            lblCaption.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            lblComment.Name = "lblComment"
            lblComment.SetBounds(8, 17, 400, 29)
            lblComment.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            btnComments.Name = "btnComments"
            btnComments.Text = "?"
            btnComments.Size = New Size(22, 22)
            btnComments.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            AddHandler btnComments.Click, Sub() MessageBox.Show(lblComment.Text, Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            SetUpLogo(picFenbeNixLogo, "picFenbeNixLogo", "F", Color.SteelBlue)
            SetUpLogo(picMelvizaLogo, "picMelvizaLogo", "M", Color.DarkOrange)
            pnlTop.Controls.AddRange(New Control() {lblCaption, lblComment, btnComments, picFenbeNixLogo, picMelvizaLogo})
            AddHandler pnlTop.Resize, AddressOf pnlTop_Resize

            pnlBottom.Name = "pnlBottom"
            pnlBottom.Dock = DockStyle.Bottom
            pnlBottom.Height = 40
            flpButtons.Name = "flpButtons"
            flpButtons.Dock = DockStyle.Fill
            flpButtons.FlowDirection = FlowDirection.RightToLeft
            flpButtons.Padding = New Padding(4, 6, 4, 4)
            flpButtons.WrapContents = False
            pnlBottom.Controls.Add(flpButtons)

            Controls.Add(pnlTop)
            Controls.Add(pnlBottom)
            ClientSize = New Size(420, 300)
            StartPosition = FormStartPosition.CenterScreen
            ResumeLayout(False)
            ArrangeTopBits()
        End Sub

        Private Shared Sub SetUpLogo(pic As PictureBox, strName As String, strLetter As String, clr As Color)
            ' A blank placeholder for the maker's logo: a coloured square with a letter.
            Dim bmp As New Bitmap(36, 36)
            Using g As Graphics = Graphics.FromImage(bmp), fnt As New Font("Microsoft Sans Serif", 16, FontStyle.Bold)
                g.Clear(clr)
                TextRenderer.DrawText(g, strLetter, fnt, New Rectangle(0, 0, 36, 36), Color.White, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            End Using
            pic.Name = strName
            pic.Image = bmp
            pic.Size = New Size(36, 36)
            pic.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        End Sub

        ''' <summary>Adds a button to the bar; buttons are laid out from the right in the order added.</summary>
        Protected Function AddBarButton(strName As String, strText As String, hdlClick As EventHandler) As Button
            Dim btn As New Button With {.Name = strName, .Text = strText, .Size = New Size(75, 25), .Margin = New Padding(3, 0, 3, 0)}
            AddHandler btn.Click, Sub(s, e)
                                      CommitGridEdits(Me)
                                      hdlClick(s, e)
                                  End Sub
            flpButtons.Controls.Add(btn)
            Return btn
        End Function

        ''' <summary>Commits a grid cell still being edited (a ticked check box), as leaving the grid does on Windows but not under Mono.</summary>
        Private Shared Sub CommitGridEdits(ctlParent As Control)
            For Each ctl As Control In ctlParent.Controls
                Dim dgv As DataGridView = TryCast(ctl, DataGridView)
                If dgv IsNot Nothing AndAlso dgv.IsCurrentCellInEditMode Then dgv.EndEdit()
                CommitGridEdits(ctl)
            Next
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            HookGrids(Me)
            MyBase.OnLoad(e)
        End Sub

        Private Sub HookGrids(ctlParent As Control)
            For Each ctl As Control In ctlParent.Controls
                If TypeOf ctl Is DataGridView Then AddHandler CType(ctl, DataGridView).CellValueChanged, AddressOf Grid_CellValueChanged
                HookGrids(ctl)
            Next
        End Sub

        ''' <summary>Windows stores a ticked box as the column's TrueValue ("1") and Mono as True, which VB does not
        ''' take as equal to 1; a Boolean becomes CheckState.Checked / Unchecked, equal to "1" / "0" and painted by Mono.</summary>
        Private Sub Grid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
            Dim cell As DataGridViewCheckBoxCell = TryCast(CType(sender, DataGridView).Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewCheckBoxCell)
            If cell IsNot Nothing AndAlso TypeOf cell.Value Is Boolean AndAlso cell.TrueValue IsNot Nothing Then
                cell.Value = If(CBool(cell.Value), CheckState.Checked, CheckState.Unchecked)
            End If
        End Sub

        ''' <summary>Closes with the given result; a close cancelled by FormClosing leaves the form open with no result.</summary>
        Protected Sub CloseWith(eResult As DialogResult)
            DialogResult = eResult
            If Not Modal Then
                Close()
                If Not IsDisposed AndAlso Visible Then DialogResult = DialogResult.None
            End If
        End Sub

#End Region

#Region "Layout"

        Private Sub ArrangeTopBits()
            ' Logos and the comments button sit at the right of the header; the labels take the rest.
            Dim intRight As Integer = pnlTop.ClientSize.Width - 6
            For Each pic As PictureBox In {picMelvizaLogo, picFenbeNixLogo}
                If pic Is picFenbeNixLogo AndAlso Not mblnFenbeNixLogoVisible Then Continue For
                If pic Is picMelvizaLogo AndAlso Not mblnMelvizaLogoVisible Then Continue For
                intRight -= pic.Width
                pic.Location = New Point(intRight, 5)
                intRight -= 4
            Next
            picFenbeNixLogo.Visible = mblnFenbeNixLogoVisible
            picMelvizaLogo.Visible = mblnMelvizaLogoVisible
            Dim blnComments As Boolean = mblnCommentButtonVisible And Not mblnCommentsButtonAlwaysHidden
            btnComments.Visible = blnComments
            If blnComments Then
                intRight -= btnComments.Width
                btnComments.Location = New Point(intRight, 12)
                intRight -= 4
            End If
            lblCaption.Width = Math.Max(50, intRight - lblCaption.Left)
            lblComment.Width = lblCaption.Width
            pnlTop.Visible = mblnTopBitsVisible
        End Sub

        Private Sub pnlTop_Resize(sender As Object, e As EventArgs)
            ArrangeTopBits()
        End Sub

#End Region

#Region "Properties"

        Public Property FormCaption As String
            Get
                Return lblCaption.Text
            End Get
            Set(value As String)
                lblCaption.Text = value
                Text = value
            End Set
        End Property

        Public Property FormComment As String
            Get
                Return lblComment.Text
            End Get
            Set(value As String)
                lblComment.Text = value
                tipComment.SetToolTip(lblComment, value)
            End Set
        End Property

        Public Property TopBitsVisible As Boolean
            Get
                Return mblnTopBitsVisible
            End Get
            Set(value As Boolean)
                mblnTopBitsVisible = value
                ArrangeTopBits()
            End Set
        End Property

        Public Property FenbeNixLogoVisible As Boolean
            Get
                Return mblnFenbeNixLogoVisible
            End Get
            Set(value As Boolean)
                mblnFenbeNixLogoVisible = value
                ArrangeTopBits()
            End Set
        End Property

        Public Property MelvizaLogoVisible As Boolean
            Get
                Return mblnMelvizaLogoVisible
            End Get
            Set(value As Boolean)
                mblnMelvizaLogoVisible = value
                ArrangeTopBits()
            End Set
        End Property

        ''' <summary>True hides the comments button whatever CommentButtonVisible says.</summary>
        Public Property CommentsButtonAlwaysHidden As Boolean
            Get
                Return mblnCommentsButtonAlwaysHidden
            End Get
            Set(value As Boolean)
                mblnCommentsButtonAlwaysHidden = value
                ArrangeTopBits()
            End Set
        End Property

        Public Property CommentButtonVisible As Boolean
            Get
                Return mblnCommentButtonVisible
            End Get
            Set(value As Boolean)
                mblnCommentButtonVisible = value
                ArrangeTopBits()
            End Set
        End Property

        ''' <summary>Address of the form's help page (kept; no help viewer here).</summary>
        Public Property WebHelpURL As String = ""

#End Region

    End Class

End Namespace
