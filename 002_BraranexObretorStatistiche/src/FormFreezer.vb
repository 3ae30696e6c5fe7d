Imports System.Drawing.Bitmap
Imports System.Drawing.Graphics
Imports System.Windows.Forms.Form

''' <summary>
''' Permette di rendere invisibili le operazioni sul form congelando l'aspetto
''' del form stesso.
''' </summary>
''' <remarks></remarks>
Public Class FormFreezer
    Implements IDisposable

    Private _form As Form
    Private _pictureBox As PictureBox
    ''' <summary>
    ''' Counts nested Freeze calls; the form stays frozen until the count drops back to zero.
    ''' </summary>
    Private _freezeCount As Integer = 0

    Public Sub New(ByVal form As Form, ByVal freezeIt As Boolean)
        _form = form
        If freezeIt Then Me.Freeze()
    End Sub
    ''' <summary>
    ''' Fa un 'freeze' sullo schermo del form passato in input creando 
    ''' una pressoché perfetta immagine e sovrapponendola al form stesso.
    ''' </summary>
    ''' <remarks>Da chiamare prima delle operazioni che modificano l'aspetto della form 
    ''' o dei suoi controlli.</remarks>
    Public Sub Freeze()
        _freezeCount += 1
        ' Nested calls only count, so one screenshot covers the outermost freeze.
        If _freezeCount > 1 Then Exit Sub

        _pictureBox = New PictureBox
        _pictureBox.SizeMode = PictureBoxSizeMode.AutoSize
        Dim formGraphics As System.Drawing.Graphics = _form.CreateGraphics()
        Dim clientRect As System.Drawing.Rectangle = _form.ClientRectangle
        _pictureBox.Image = New System.Drawing.Bitmap(clientRect.Width, clientRect.Height, formGraphics)
        formGraphics.Dispose()
        With System.Drawing.Graphics.FromImage(_pictureBox.Image)
            ' The copy is taken from the screen, so anything drawn over the client area at that
            ' moment ends up in the image.
            .CopyFromScreen(_form.PointToScreen(New Point(clientRect.Left, clientRect.Top)), New Point(0, 0), New Size(clientRect.Width, clientRect.Height))
            .Dispose()
        End With
        _form.Controls.Add(_pictureBox)
        ' On top of the z-order, the picture box hides the controls being changed underneath.
        _pictureBox.BringToFront()
    End Sub

    ''' <summary>
    ''' Scongela lo schermo e rimuove l'immagine dal form.
    ''' </summary>
    ''' <param name="force">se impostato a TRUE forza lo scongelamento e il
    ''' rilascio delle risorse.</param>
    ''' <remarks></remarks>
    Public Sub Unfreeze(ByVal force As Boolean)
        If _freezeCount = 0 Then Exit Sub
        _freezeCount -= 1
        ' force drops every nesting level at once.
        If force Then _freezeCount = 0
        If _freezeCount > 0 Then Exit Sub

        ' Disposing the control also removes it from the form's Controls; its image is not disposed with it.
        _pictureBox.Image.Dispose()
        _pictureBox.Dispose()
        _pictureBox = Nothing
    End Sub
    ''' <summary>
    ''' Indica se il form attualmente è congelato.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsFrozen() As Boolean
        Get
            Return _freezeCount > 0
        End Get
        Set(ByVal Value As Boolean)
            'do nothing
        End Set
    End Property

#Region " IDisposable Support "
    Private disposedValue As Boolean = False

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
            ' Dispose forces the unfreeze so the image is removed even when Freeze and Unfreeze
            ' calls were unbalanced.
            Me.Unfreeze(True)
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Dispose.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Il codice in questa routine di Visual Basic consente di distruggere correttamente la classe personalizzata.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
