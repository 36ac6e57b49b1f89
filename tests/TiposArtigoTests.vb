Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Web
Imports BackofficeValdevioVending.Controllers
Imports BackofficeValdevioVending.Repositories

' Job 10: item types, with the image upload, through TiposArtigoController.
<Collection("BaseDados")>
Public Class TiposArtigoTests
    ''' <summary>
    ''' One controller instance serves every test in the class; xUnit runs tests of the same
    ''' collection one at a time, so the tests never drive this shared instance concurrently.
    ''' </summary>
    Private ReadOnly controlador As New TiposArtigoController()

    ''' <summary>
    ''' An in-memory upload that overrides only ContentLength and InputStream; every other
    ''' HttpPostedFileBase member keeps its base behaviour.
    ''' </summary>
    Private Class Ficheiro
        Inherits HttpPostedFileBase
        Private ReadOnly dados As Byte()
        Public Sub New(dados As Byte())
            Me.dados = dados
        End Sub
        Public Overrides ReadOnly Property ContentLength As Integer
            Get
                Return dados.Length
            End Get
        End Property
        Public Overrides ReadOnly Property InputStream As Stream
            Get
                ' A new stream on each read always starts at position 0, and disposing one stream
                ' leaves later reads unaffected.
                Return New MemoryStream(dados)
            End Get
        End Property
    End Class

    ' A PNG of random pixels: it does not compress, so its size follows its width and height.
    Private Shared Function Imagem(lado As Integer) As Byte()
        ' Seeding with the side length yields the same pixels, and so the same file size, on every
        ' run.
        Dim aleatorio As New Random(lado)
        Using bitmap As New Bitmap(lado, lado), saida As New MemoryStream()
            For x = 0 To lado - 1
                For y = 0 To lado - 1
                    bitmap.SetPixel(x, y, Color.FromArgb(aleatorio.Next(256), aleatorio.Next(256), aleatorio.Next(256)))
                Next
            Next
            bitmap.Save(saida, ImageFormat.Png)
            Return saida.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Posts the form key "TiposArtigo.stringNome" and passes Nothing as the file when no image is
    ''' given. It then finds the new row in Index by name, so Single throws if the name is missing
    ''' or appears twice.
    ''' </summary>
    Private Function Adicionar(nome As String, imagem As Byte()) As TiposArtigo
        Dim formulario As New FormCollection From {{"TiposArtigo.stringNome", nome}}
        Assert.IsType(Of RedirectToRouteResult)(controlador.AdicionarRegisto(formulario, If(imagem Is Nothing, Nothing, New Ficheiro(imagem))))
        Return CType(CType(controlador.Index(), ViewResult).Model, List(Of TiposArtigo)).Single(Function(t) t.stringNome.Value = nome)
    End Function

    <Fact>
    Public Sub AdicionaEditaEEliminaTipo()
        Dim tipo = Adicionar("Capacetes", Nothing)
        Dim id As Integer = tipo.intId.Value
        ' Model is typed Object, so reading stringNome relies on late binding.
        Assert.Equal("Capacetes", CType(controlador.Edit(id), ViewResult).Model.stringNome.Value)
        Assert.Equal("Error", CType(controlador.Edit(9999), ViewResult).ViewName)
        controlador.Update(New FormCollection From {{"TiposArtigo.intId", id.ToString()}, {"TiposArtigo.stringNome", "Capacetes de obra"}}, Nothing)
        Assert.Equal("Capacetes de obra", GenericRepository.GetModelsFromTable(Of TiposArtigo)("tbl_TiposArtigo", "WHERE intId = " & id).Single().stringNome.Value)
        ' Without TiposArtigo.intId the update is expected to return the Error view.
        Assert.Equal("Error", CType(controlador.Update(New FormCollection From {{"TiposArtigo.stringNome", "x"}}, Nothing), ViewResult).ViewName)
        ' Gives the controller a request context so that ControllerActionInvoker can route an
        ' action by name.
        BaseDadosFixture.Pedido(controlador)
        controlador.RouteData.Values("length") = "3"
        controlador.RouteData.Values("id") = id.ToString()
        ' InvokeAction returns False when it matches no action named Delete for this request; the
        ' next Index confirms the row is still there.
        Assert.False(New ControllerActionInvoker().InvokeAction(controlador.ControllerContext, "Delete"))
        Assert.Contains(CType(CType(controlador.Index(), ViewResult).Model, List(Of TiposArtigo)), Function(t) t.intId.Value = id)
        controlador.Delete(3, id)
        Assert.DoesNotContain(CType(CType(controlador.Index(), ViewResult).Model, List(Of TiposArtigo)), Function(t) t.intId.Value = id)
    End Sub

    <Fact>
    Public Sub ImagemPequenaGuardadaComoJpeg()
        Dim tipo = Adicionar("Máscaras", Imagem(40))
        ' Column 3 of the first returned row holds the stored image's file name.
        Dim nome As String = SQLQueryRepository.getOneRowFromTable("tbl_TiposArtigo", "WHERE intId = " & tipo.intId.Value)(0)(3)
        ' Image.FromFile keeps the file locked until the image is disposed.
        Using guardada = Image.FromFile(Path.Combine("C:\IMG_EPI", nome))
            Assert.Equal(ImageFormat.Jpeg.Guid, guardada.RawFormat.Guid)
            ' A PNG upload comes back as a JPEG, and the 40-pixel width confirms a small image
            ' keeps its size.
            Assert.Equal(40, guardada.Width)
        End Using
    End Sub

    <Fact>
    Public Sub ImagemGrandeEscritaComMenosDe1MB()
        Dim grande = Imagem(1200)
        ' 1200 × 1200 random pixels are about 1.44 million pixels at 3 bytes each, roughly 4.3 MB,
        ' which is far above 1,048,576 bytes. Checking this first means the later size assertion
        ' actually tests something.
        Assert.True(grande.Length > 1024 * 1024)
        Dim tipo = Adicionar("Coletes", grande)
        Dim nome As String = SQLQueryRepository.getOneRowFromTable("tbl_TiposArtigo", "WHERE intId = " & tipo.intId.Value)(0)(3)
        Dim ficheiro As New FileInfo(Path.Combine("C:\IMG_EPI", nome))
        Assert.True(ficheiro.Length < 1024 * 1024)
        Using guardada = Image.FromFile(ficheiro.FullName)
            Assert.Equal(ImageFormat.Jpeg.Guid, guardada.RawFormat.Guid)
        End Using
    End Sub
End Class
