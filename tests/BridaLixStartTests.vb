<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class BridaLixStartTests
    <Test>
    Public Sub MainFormLoadsSettingsAndGeometry()
        Dim f = BridaLixStart.MainForm()
        Assert.That(f.Visible)
        Assert.That(BridaLix.Common.Geom.GetDimNameArray.Length, [Is].GreaterThan(0))
        Assert.That(IO.File.Exists(IO.Path.Combine(BridaLixStart.FilesDir, "Geometry.dat")))
    End Sub
End Class
