Imports System.Reflection
Imports AxSHDocVw
Imports DraleZa.NavHistory

''' <summary>The header's navigation, through frmMaster's methods that the header calls.</summary>
Public Class NavigationTests

    <Fact>
    Public Sub AnAddressShowsTheBrowserAndBackForwardAndHomeFollow()
        Using master As New LorraNor.frmMaster()
            ' The browser is read by reflection from frmMaster's non-public field B, because the
            ' test has no other way to reach it.
            Dim browser As AxWebBrowser = CType(GetType(LorraNor.frmMaster).GetField("B", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(master), AxWebBrowser)
            Dim bar As New TextBox()
            ' bar stands in for the header's address box; NavigateToPage writes the page's URL
            ' into it.
            master.NavigateToPage(New NavItem With {.NavType = NavTypeEnum.navUrl, .URL = "http://one.example/"}, bar)
            Assert.True(browser.Visible)
            ' A URL item hides MP and shows the browser.
            Assert.False(master.MP.Visible)
            Assert.Equal("http://one.example/", browser.LocationURL)
            Assert.Equal("http://one.example/", bar.Text)
            master.NavigateToPage(New NavItem With {.NavType = NavTypeEnum.navUrl, .URL = "http://two.example/"}, bar)

            ' Two pages have been visited, so Back returns to the first one.
            master.NavBack(bar)
            Assert.Equal("http://one.example/", bar.Text)
            master.NavForward(bar)
            Assert.Equal("http://two.example/", bar.Text)
            ' Forward from the last page in the history has nowhere to go, so the browser stays on
            ' the second page.
            master.NavForward(bar)
            Assert.Equal("http://two.example/", browser.LocationURL)

            ' A navMneName item carries no URL and switches from the browser back to MP.
            master.NavigateToPage(New NavItem With {.NavType = NavTypeEnum.navMneName}, bar)
            Assert.False(browser.Visible)
            Assert.True(master.MP.Visible)
        End Using
    End Sub

End Class
