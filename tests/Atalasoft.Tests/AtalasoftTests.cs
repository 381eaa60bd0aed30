/*
 * Unit tests check four things: the default values of the render settings, that extracted image
 * info keeps the same image and matrix objects, that a page collection keeps its stream, password
 * and flag, and that the wrong-password exception keeps its message and inner exception through
 * binary serialization.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using Atalasoft.Imaging;
using Atalasoft.Imaging.Codec.Pdf;
using Xunit;

public class AtalasoftTests {
    [Fact]
    public void RenderSettingsHaveTheirDefaults() {
        var c = new ColorRenderSettings();
        Assert.Equal(Color.White, c.BackColor);
        Assert.Equal(ColorTransformationMode.HighSpeed, c.RenderMode);
        var r = new RenderSettings();
        Assert.Equal(AnnotationRenderSettings.RenderAll, r.AnnotationSettings);
        Assert.Null(r.FontSubstitutionMap);
        Assert.Null(r.ColorSettings);
    }

    [Fact]
    public void ExtractedImageInfoKeepsImageAndMatrix() {
        var image = new AtalaImage();
        // The matrix scales by 2 and translates by (5, 7), but Assert.Same checks only object
        // identity, so these values are never compared.
        var matrix = new Matrix(2, 0, 0, 2, 5, 7);
        var info = new ExtractedImageInfo(image, matrix);
        Assert.Same(image, info.Image);
        Assert.Same(matrix, info.Transformation);
    }

    [Fact]
    public void PageCollectionOpensFromStreamWithPassword() {
        // These four bytes are never parsed; the test only checks that the same stream object is
        // kept.
        var stream = new MemoryStream(new byte[] { 37, 80, 68, 70 });
        var pages = new PageCollection(stream, "secret");
        Assert.Same(stream, pages.Stream);
        Assert.Equal("secret", pages.Password);
        // Flag is true because the PageCollection constructor always passes true to its base.
        Assert.True(pages.Flag);
    }

    [Fact]
    public void WrongPasswordExceptionSurvivesSerialization() {
        var inner = new InvalidOperationException("bad key");
        var f = new BinaryFormatter();
        var ms = new MemoryStream();
        f.Serialize(ms, new WrongPasswordException("wrong password", inner));
        // Rewinding the stream is required so that Deserialize reads from the first written byte
        // rather than the end.
        ms.Position = 0;
        var e = (WrongPasswordException)f.Deserialize(ms);
        Assert.Equal("wrong password", e.Message);
        Assert.IsType<InvalidOperationException>(e.InnerException);
        Assert.Equal("bad key", e.InnerException.Message);
    }
}
