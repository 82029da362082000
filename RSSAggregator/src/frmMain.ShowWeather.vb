' Builds a detailed weather page as an HTML file in the user's folder from one location's XML
' node, then shows it. ShowWeather writes the page in order: a header with the location name, data
' timestamps and any stored download problem; a current-conditions table; a table with a day and a
' night column for each forecast day; and optional promotional links. Readings are converted to
' metric units unless the location's UseFahrenheit, UseMiles or UseInches flag is "Y". Values are
' read through GetWeatherNode, and HtmlWeatherNode encodes the ones placed as text in the markup.
' The writer is closed before the page is opened in the system's default handler or in the form's
' Browser control, so the file is complete when it is loaded.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.IO
Imports System.Text

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
	

	''' <summary>
	''' The code reads loc/dnam, CCLastAccessed and DayfLastAccessed straight through InnerText, so
	''' the node is expected to contain them. The cc, dayf and lnks children are read through
	''' GetWeatherNode or guarded by Nothing checks. The unit flags are always read from this
	''' location node, even inside the forecast loop.
	''' </summary>
	Public Sub ShowWeather(ByVal xmlLocation As XmlNode)
        'Show detailed weather information
		Dim xmlDayNode, xmlNode, xmlPart As XmlNode
		
        ' The writer is declared before the Try so that the Finally block can close it.
        Dim streamWriter As StreamWriter
        ' FileMode.Create replaces any page left by an earlier call, so each call rewrites the
        ' same file that is opened at the end.
        Dim fileStream As New FileStream(Path.Combine(userDirectory, "WeatherDetail.html"), FileMode.Create)
        streamWriter = New StreamWriter(fileStream, Encoding.UTF8)
        ' All writing happens inside the Try, so the writer is closed and its UTF-8 output flushed
        ' even if a CDate, CInt or CDbl conversion throws partway through.
        Try
		
        streamWriter.WriteLine("<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml11/DTD/xhtml11.dtd"">")
		streamWriter.WriteLine("<html xmlns=""http://www.w3.org/1999/xhtml"" xml:lang=""en"">")
        streamWriter.WriteLine("<head>")
        streamWriter.WriteLine("<base href=""file:///" & Application.StartupPath.Replace("\", "/").Replace(" ", "%20") & "/"" />")
		
        streamWriter.WriteLine("<title>Weather detail</title>")
        'Use the user's local style sheet where possible
		
        If File.Exists(Path.Combine(Application.StartupPath, "MyWeatherStyle.css")) Then
            ' The local sheet is looked for in the startup folder, not in userDirectory, because
            ' the relative href resolves through the base element.
            streamWriter.WriteLine("<link rel=""stylesheet"" type=""text/css"" href=""MyWeatherStyle.css"" />")
        Else
            streamWriter.WriteLine("<link rel=""stylesheet"" type=""text/css"" href=""RSSAggregatorWeather.css"" />")
        End If
		
        ' The declared charset matches the Encoding.UTF8 given to the writer, so the degree and
        ' registered signs written below display correctly.
        streamWriter.WriteLine("<meta http-equiv=""Content-Type"" content=""text/html; charset=UTF-8"" />")
        streamWriter.WriteLine("</head>")

        streamWriter.WriteLine("<body>")

        streamWriter.WriteLine("  <div class=""bigSpacer"" ><p>&nbsp;</p></div>")
		
        streamWriter.WriteLine("  <table class=""mainSection"">")
        streamWriter.WriteLine("    <tr><td><a href=""http://www.weather.com/?prod=xoap&amp;par=YOUR_PARTNER_ID""><img src=""TWCLogo.gif"" alt=""The Weather Channel"" height=""64"" width=""86"" /></a><img src=""pixel.gif"" width=""15"" height=""1"" alt="""" /></td>")
        ' The display name comes from the feed, so it is HTML-encoded before going inside the
        ' heading.
        streamWriter.WriteLine("    <td><h1>Weather for " & System.Net.WebUtility.HtmlEncode(xmlLocation.SelectSingleNode("loc/dnam").InnerText) & "</h1>")
        streamWriter.WriteLine("      <p class=""providedBy"">Weather data provided by <a href=""http://www.weather.com/?prod=xoap&amp;par=YOUR_PARTNER_ID"">weather.com</a><sup>®</sup></p>")
		
        ' A blank or whitespace-only timestamp skips the line. Otherwise CDate parses the text
        ' with the current culture. "HH:mm" gives a 24-hour time, and "Long Date" is the VB named
        ' format that uses the system's long date pattern.
        If xmlLocation.SelectSingleNode("CCLastAccessed").InnerText.Trim <> "" Then
            streamWriter.WriteLine("      <p class=""subText"">Current conditions as at " & Format(CDate(xmlLocation.SelectSingleNode("CCLastAccessed").InnerText), "HH:mm") & " on " & Format(CDate(xmlLocation.SelectSingleNode("CCLastAccessed").InnerText), "Long Date") & "</p>")
        End If
		
        If xmlLocation.SelectSingleNode("DayfLastAccessed").InnerText.Trim <> "" Then
            ' The forecast timestamp needs both a non-empty DayfLastAccessed and a dayf element,
            ' so it is not shown when the forecast itself is not shown.
            If Not xmlLocation.SelectSingleNode("dayf") Is Nothing Then
                streamWriter.WriteLine("      <p class=""subText"">Forecast as at " & Format(CDate(xmlLocation.SelectSingleNode("DayfLastAccessed").InnerText), "HH:mm") & " on " & Format(CDate(xmlLocation.SelectSingleNode("DayfLastAccessed").InnerText), "Long Date") & "</p>")
            End If
        End If
		
        ' A non-empty weatherXMLProblem holds the message from the last fetch. It is encoded
        ' because it may contain arbitrary text.
        If weatherXMLProblem <> "" Then
            streamWriter.WriteLine("      <p class=""weatherProblem"">Problem getting data: " & System.Net.WebUtility.HtmlEncode(weatherXMLProblem) & "</p>")
            ' The caution is added only when a forecast timestamp exists, that is, when there is
            ' earlier data on the page.
            If xmlLocation.SelectSingleNode("DayfLastAccessed").InnerText.Trim <> "" Then
                streamWriter.WriteLine("      <p>The data below may not be up-to-date.</p>")
            End If
        End If
        streamWriter.WriteLine("    </td></tr>")
        streamWriter.WriteLine("  </table>")
		
        streamWriter.WriteLine("  <div class=""bigSpacer"" ><p>&nbsp;</p></div>")
        streamWriter.WriteLine("  <table class=""mainSection"">")
        streamWriter.WriteLine("    <tr><td colspan=""2"">" & "<h2>Current Conditions</h2>")
        
        'Show current conditions
        streamWriter.WriteLine("      <table>")
        ' The icon name is encoded and ".png" is appended. The img tag is split across two Write
        ' calls and continues on the next line. The 40-pixel spacers on either side centre the
        ' 64-pixel icon.
        streamWriter.Write("        <tr><td><img src=""pixel.gif"" width=""40"" height=""64"" alt="""" /><img src=""" & System.Net.WebUtility.HtmlEncode(GetWeatherIcon(xmlLocation, "cc/icon")) & ".png")
        streamWriter.Write(""" height=""64"" width=""64"" alt="""" /><img src=""pixel.gif"" width=""40"" height=""64"" alt="""" />")
        If GetWeatherNode(xmlLocation, "cc/t") <> "" Then streamWriter.Write("<p class=""caption"">" & HtmlWeatherNode(xmlLocation, "cc/t") & "</p>")
        streamWriter.WriteLine("</td>")
        streamWriter.WriteLine("          <td>")
        ' Each reading follows the same pattern. An empty value is omitted, a non-numeric value is
        ' shown encoded as plain text, and a numeric value is shown in Fahrenheit or converted.
        If GetWeatherNode(xmlLocation, "cc/tmp") <> "" Then
            If Not IsNumeric(GetWeatherNode(xmlLocation, "cc/tmp")) Then
                streamWriter.WriteLine("            <p>Temperature: " & HtmlWeatherNode(xmlLocation, "cc/tmp") & "</p>")
            Else
                If GetWeatherNode(xmlLocation, "UseFahrenheit") = "Y" Then
                    streamWriter.WriteLine("            <p>Temperature: " & GetWeatherNode(xmlLocation, "cc/tmp") & "°F</p>")
                Else
                    ' CInt rounds the product to the nearest integer (ties go to even). For
                    ' example, "50" gives 5/9 * 18 = 10, shown as "10°C", and "33" gives 0.556,
                    ' shown as "1°C".
                    streamWriter.WriteLine("            <p>Temperature: " & Format(CInt(5 / 9 * (CInt(GetWeatherNode(xmlLocation, "cc/tmp")) - 32)), "#0") & "°C</p>")
                End If
            End If
        End If
        If GetWeatherNode(xmlLocation, "cc/flik") <> "" Then
            If Not IsNumeric(GetWeatherNode(xmlLocation, "cc/flik")) Then
                streamWriter.WriteLine("            <p>Feels like: " & HtmlWeatherNode(xmlLocation, "cc/flik") & "</p>")
            ElseIf GetWeatherNode(xmlLocation, "UseFahrenheit") = "Y" Then
                streamWriter.WriteLine("            <p>Feels like: " & GetWeatherNode(xmlLocation, "cc/flik") & "°F</p>")
            Else
                ' Uses the same conversion as temperature; for example, "23" gives 5/9 * -9 = -5,
                ' shown as "-5°C".
                streamWriter.WriteLine("            <p>Feels like: " & Format(CInt(5 / 9 * (CInt(GetWeatherNode(xmlLocation, "cc/flik")) - 32)), "#0") & "°C</p>")
            End If
        End If
        ' The paragraph is opened with Write and left open so that the pressure trend can be
        ' appended on the same line before it is closed.
        If GetWeatherNode(xmlLocation, "cc/bar/r") <> "" Then
            If Not IsNumeric(GetWeatherNode(xmlLocation, "cc/bar/r")) Then
                streamWriter.Write("            <p>Pressure: " & HtmlWeatherNode(xmlLocation, "cc/bar/r"))
            Else
                If GetWeatherNode(xmlLocation, "UseInches") = "Y" Then
                    streamWriter.Write("            <p>Pressure: " & GetWeatherNode(xmlLocation, "cc/bar/r") & " inches")
                Else
                    ' Inches of mercury are converted to millibars; for example, "30.00" * 33.7685
                    ' = 1013.055, shown as "1013 mb".
                    streamWriter.Write("            <p>Pressure: " & Format(CDbl(GetWeatherNode(xmlLocation, "cc/bar/r")) * 33.7685, "#0") & " mb")
                End If
            End If
            ' Both branches finish the line and close the paragraph opened above, so a pressure
            ' value always yields one complete paragraph.
            If GetWeatherNode(xmlLocation, "cc/bar/d") <> "" Then
                streamWriter.WriteLine(" and " & HtmlWeatherNode(xmlLocation, "cc/bar/d") & "</p>")
            Else
                streamWriter.WriteLine("</p>")
            End If
        End If
		
        ' The wind line joins the speed with the direction text from wind/t, which is encoded.
        If GetWeatherNode(xmlLocation, "cc/wind/s") <> "" Then
            If Not IsNumeric(GetWeatherNode(xmlLocation, "cc/wind/s")) Then
                streamWriter.WriteLine("            <p>Wind: " & HtmlWeatherNode(xmlLocation, "cc/wind/s") & "</p>")
            Else
                If GetWeatherNode(xmlLocation, "UseMiles") = "Y" Then
                    streamWriter.WriteLine("            <p>Wind: " & GetWeatherNode(xmlLocation, "cc/wind/s") & " mph " & HtmlWeatherNode(xmlLocation, "cc/wind/t") & "</p>")
                Else
                    ' The speed is rounded to an integer by CInt before conversion. For example,
                    ' "10" * 1.609344 = 16.09, shown as "16 kph", and "12.5" first becomes 12.
                    streamWriter.WriteLine("            <p>Wind: " & Format(CInt(GetWeatherNode(xmlLocation, "cc/wind/s")) * 1.609344, "#0") & " kph " & HtmlWeatherNode(xmlLocation, "cc/wind/t") & "</p>")
                End If
            End If
        End If
        If GetWeatherNode(xmlLocation, "cc/wind/gust") <> "" Then
            If Not IsNumeric(GetWeatherNode(xmlLocation, "cc/wind/gust")) Then
                streamWriter.WriteLine("            <p>Gusting to: " & HtmlWeatherNode(xmlLocation, "cc/wind/gust") & "</p>")
            ElseIf GetWeatherNode(xmlLocation, "UseMiles") = "Y" Then
                streamWriter.WriteLine("            <p>Gusting to: " & GetWeatherNode(xmlLocation, "cc/wind/gust") & " mph</p>")
            Else
                streamWriter.WriteLine("            <p>Gusting to: " & Format(CInt(GetWeatherNode(xmlLocation, "cc/wind/gust")) * 1.609344, "#0") & " kph</p>")
            End If
        End If
        If GetWeatherNode(xmlLocation, "cc/hmid") <> "" Then
            ' Humidity is written as text with a percent sign and has no numeric check or unit
            ' conversion.
            streamWriter.WriteLine("            <p>Humidity: " & HtmlWeatherNode(xmlLocation, "cc/hmid") & "%</p>")
        End If
		
        If GetWeatherNode(xmlLocation, "cc/vis") <> "" Then
            If Not IsNumeric(GetWeatherNode(xmlLocation, "cc/vis")) Then
                streamWriter.WriteLine("            <p>Visibility: " & HtmlWeatherNode(xmlLocation, "cc/vis") & "</p>")
            ElseIf GetWeatherNode(xmlLocation, "UseMiles") = "Y" Then
                streamWriter.WriteLine("            <p>Visibility: " & GetWeatherNode(xmlLocation, "cc/vis") & " miles</p>")
            Else
                ' Visibility goes through CDbl, so decimals are kept. "#0.#" shows at most one
                ' decimal place; for example, "10" miles becomes 16.09344, shown as "16.1 km".
                streamWriter.WriteLine("            <p>Visibility: " & Format(CDbl(GetWeatherNode(xmlLocation, "cc/vis")) * 1.609344, "#0.#") & " km</p>")
            End If
        End If
		
        If GetWeatherNode(xmlLocation, "cc/uv/i") <> "" Then
            ' The numeric index is followed by its descriptive text from uv/t, and both are
            ' encoded.
            streamWriter.WriteLine("            <p>UV index: " & HtmlWeatherNode(xmlLocation, "cc/uv/i") & " " & HtmlWeatherNode(xmlLocation, "cc/uv/t") & "</p>")
        End If
        If GetWeatherNode(xmlLocation, "cc/dewp") <> "" Then
            If Not IsNumeric(GetWeatherNode(xmlLocation, "cc/dewp")) Then
                streamWriter.WriteLine("            <p>Dew point: " & HtmlWeatherNode(xmlLocation, "cc/dewp") & "</p>")
            ElseIf GetWeatherNode(xmlLocation, "UseFahrenheit") = "Y" OrElse Not IsNumeric(GetWeatherNode(xmlLocation, "cc/dewp")) Then
                streamWriter.WriteLine("            <p>Dew point: " & GetWeatherNode(xmlLocation, "cc/dewp") & "°F</p>")
            Else
                ' Uses the same conversion as temperature; for example, "41" gives 5/9 * 9 = 5,
                ' shown as "5°C".
                streamWriter.WriteLine("            <p>Dew point: " & Format(CInt(5 / 9 * (CInt(GetWeatherNode(xmlLocation, "cc/dewp")) - 32)), "#0") & "°C</p>")
            End If
        End If
		
        'End current conditions
        streamWriter.WriteLine("          </td></tr>")
        ' Closes the inner readings table, the outer cell and row, and the current-conditions
        ' mainSection table.
        streamWriter.WriteLine("      </table></td></tr></table>")
		
        'If we have a forecast
        If Not xmlLocation.SelectSingleNode("dayf") Is Nothing Then
            'Show daily forecast
            streamWriter.WriteLine("  <div class=""bigSpacer"" ><p>&nbsp;</p></div>")
            streamWriter.WriteLine("  <table class=""mainSection"">")
            streamWriter.WriteLine("    <tr><td colspan=""2"" ><h2>Day and Night Forecasts</h2></td></tr>")
			
            ' Each day node produces two rows: a heading row spanning both columns, and a row with
            ' a daytime cell and a night cell.
            For Each xmlDayNode In xmlLocation.SelectNodes("dayf/day")
                ' The heading joins the day's t and dt attributes, both encoded.
                streamWriter.WriteLine("    <tr><td colspan=""2""><h3>" & System.Net.WebUtility.HtmlEncode(xmlDayNode.Attributes("t").Value.ToString) & " " & System.Net.WebUtility.HtmlEncode(xmlDayNode.Attributes("dt").Value.ToString) & "</h3></td></tr>")
                streamWriter.WriteLine("    <tr><td>")
				
                'Daytime and Night
                xmlPart = xmlDayNode.SelectSingleNode("part[1]") 'Daytime part
                ' XPath positions are 1-based, so part[1] is the first part child. The high and
                ' sunrise come from the day node, and the other values come from this part.
                streamWriter.WriteLine("      <table>")
                streamWriter.Write("        <tr><td><img src=""pixel.gif"" width=""40"" height=""64"" alt="""" /><img src=""" & System.Net.WebUtility.HtmlEncode(GetWeatherIcon(xmlPart, "icon")) & ".png")
                streamWriter.Write(""" height=""64"" width=""64"" alt="""" /><img src=""pixel.gif"" width=""40"" height=""64"" alt="""" />")

                If GetWeatherNode(xmlPart, "t") <> "" Then streamWriter.Write("<p class=""caption"">" & HtmlWeatherNode(xmlPart, "t") & "</p>")
                streamWriter.WriteLine("</td>")
                streamWriter.WriteLine("          <td>")
                ' The unit flag is read from xmlLocation, not from the day node, so the whole
                ' forecast follows the location setting.
                If GetWeatherNode(xmlDayNode, "hi") <> "" Then
                    If Not IsNumeric(GetWeatherNode(xmlDayNode, "hi")) Then
                        streamWriter.WriteLine("            <p>Daytime high: " & HtmlWeatherNode(xmlDayNode, "hi") & "</p>")
                    Else
                        If GetWeatherNode(xmlLocation, "UseFahrenheit") = "Y" Then
                            streamWriter.WriteLine("            <p>Daytime high: " & GetWeatherNode(xmlDayNode, "hi") & "°F</p>")
                        Else
                            streamWriter.WriteLine("            <p>Daytime high: " & Format(CInt(5 / 9 * (CInt(GetWeatherNode(xmlDayNode, "hi")) - 32)), "#0") & "°C</p>")
                        End If
                    End If
                End If
                If GetWeatherNode(xmlPart, "wind/s") <> "" Then
                    If Not IsNumeric(GetWeatherNode(xmlPart, "wind/s")) Then
                        streamWriter.WriteLine("            <p>Wind: " & HtmlWeatherNode(xmlPart, "wind/s") & "</p>")
                    Else
                        If GetWeatherNode(xmlLocation, "UseMiles") = "Y" Then
                            streamWriter.WriteLine("            <p>Wind: " & GetWeatherNode(xmlPart, "wind/s") & " mph " & HtmlWeatherNode(xmlPart, "wind/t") & "</p>")
                        Else
                            ' Converts to kph in the same way as the current wind, rounding to an
                            ' integer before multiplying.
                            streamWriter.WriteLine("            <p>Wind: " & Format(CInt(GetWeatherNode(xmlPart, "wind/s")) * 1.609344, "#0") & " kph " & HtmlWeatherNode(xmlPart, "wind/t") & "</p>")
                        End If
                    End If
                End If
                If GetWeatherNode(xmlPart, "wind/gust") <> "" Then
                    If Not IsNumeric(GetWeatherNode(xmlPart, "wind/gust")) Then
                        streamWriter.WriteLine("            <p>Gusting to: " & HtmlWeatherNode(xmlPart, "wind/gust") & "</p>")
                    ElseIf GetWeatherNode(xmlLocation, "UseMiles") = "Y" Then
                        streamWriter.WriteLine("            <p>Gusting to: " & GetWeatherNode(xmlPart, "wind/gust") & " mph</p>")
                    Else
                        streamWriter.WriteLine("            <p>Gusting to: " & Format(CInt(GetWeatherNode(xmlPart, "wind/gust")) * 1.609344, "#0") & " kph</p>")
                    End If
                End If
                ' Daytime precipitation is written only when the day also has a high value. The
                ' night column writes its precipitation without that condition.
                If GetWeatherNode(xmlPart, "ppcp") <> "" And GetWeatherNode(xmlDayNode, "hi") <> "" Then
                    streamWriter.WriteLine("            <p>Precipitation: " & HtmlWeatherNode(xmlPart, "ppcp") & "%</p>")
                End If
                If GetWeatherNode(xmlPart, "hmid") <> "" Then
                    streamWriter.WriteLine("            <p>Humidity: " & HtmlWeatherNode(xmlPart, "hmid") & "%</p>")
                End If
                If GetWeatherNode(xmlDayNode, "sunr") <> "" Then
                    streamWriter.WriteLine("            <p>Sunrise: " & HtmlWeatherNode(xmlDayNode, "sunr") & "</p>")
                End If
                ' Closes the daytime readings table and its cell, leaving the row open for the
                ' night cell.
                streamWriter.WriteLine("          </td></tr></table></td>")
				
                'Night time
                streamWriter.WriteLine("        <td>")
                ' part[2] is the second part child and supplies the night icon, caption, wind,
                ' precipitation and humidity.
                xmlPart = xmlDayNode.SelectSingleNode("part[2]") 'Nightime part
                streamWriter.WriteLine("      <table>")
                ' The night column uses 30-pixel spacers instead of 40.
                streamWriter.Write("        <tr><td><img src=""pixel.gif"" width=""30"" height=""64"" alt="""" /><img src=""" & System.Net.WebUtility.HtmlEncode(GetWeatherIcon(xmlPart, "icon")) & ".png")
                streamWriter.Write(""" height=""64"" width=""64"" alt="""" /><img src=""pixel.gif"" width=""30"" height=""64"" alt="""" />")

                If GetWeatherNode(xmlPart, "t") <> "" Then streamWriter.Write("<p class=""caption"">" & HtmlWeatherNode(xmlPart, "t") & "</p>")
                streamWriter.WriteLine("</td>")
                streamWriter.WriteLine("          <td >")
                ' The low and the sunset come from the day node, as the high and sunrise do in the
                ' daytime cell.
                If GetWeatherNode(xmlDayNode, "low") <> "" Then
                    If Not IsNumeric(GetWeatherNode(xmlDayNode, "low")) Then
                        streamWriter.WriteLine("            <p>Nighttime low: " & HtmlWeatherNode(xmlDayNode, "low") & "</p>")
                    Else
                        If GetWeatherNode(xmlLocation, "UseFahrenheit") = "Y" Then
                            streamWriter.WriteLine("            <p>Nighttime low: " & GetWeatherNode(xmlDayNode, "low") & "°F</p>")
                        Else
                            streamWriter.WriteLine("            <p>Nighttime low: " & Format(CInt(5 / 9 * (CInt(GetWeatherNode(xmlDayNode, "low")) - 32)), "#0") & "°C</p>")
                        End If
                    End If
                End If
                If GetWeatherNode(xmlPart, "wind/s") <> "" Then
                    If Not IsNumeric(GetWeatherNode(xmlPart, "wind/s")) Then
                        streamWriter.WriteLine("            <p>Wind: " & HtmlWeatherNode(xmlPart, "wind/s") & "</p>")
                    Else
                        If GetWeatherNode(xmlLocation, "UseMiles") = "Y" Then
                            streamWriter.WriteLine("            <p>Wind: " & GetWeatherNode(xmlPart, "wind/s") & " mph " & HtmlWeatherNode(xmlPart, "wind/t") & "</p>")
                        Else
                            streamWriter.WriteLine("            <p>Wind: " & Format(CInt(GetWeatherNode(xmlPart, "wind/s")) * 1.609344, "#0") & " kph " & HtmlWeatherNode(xmlPart, "wind/t") & "</p>")
                        End If
                    End If
                End If
                If GetWeatherNode(xmlPart, "wind/gust") <> "" Then
                    If Not IsNumeric(GetWeatherNode(xmlPart, "wind/gust")) Then
                        streamWriter.WriteLine("            <p>Gusting to: " & HtmlWeatherNode(xmlPart, "wind/gust") & "</p>")
                    ElseIf GetWeatherNode(xmlLocation, "UseMiles") = "Y" Then
                        streamWriter.WriteLine("            <p>Gusting to: " & GetWeatherNode(xmlPart, "wind/gust") & " mph</p>")
                    Else
                        streamWriter.WriteLine("            <p>Gusting to: " & Format(CInt(GetWeatherNode(xmlPart, "wind/gust")) * 1.609344, "#0") & " kph</p>")
                    End If
                End If
                If GetWeatherNode(xmlPart, "ppcp") <> "" Then
                    streamWriter.WriteLine("            <p>Precipitation: " & HtmlWeatherNode(xmlPart, "ppcp") & "%</p>")
                End If
                If GetWeatherNode(xmlPart, "hmid") <> "" Then
                    streamWriter.WriteLine("            <p>Humidity: " & HtmlWeatherNode(xmlPart, "hmid") & "%</p>")
                End If
                If GetWeatherNode(xmlDayNode, "suns") <> "" Then
                    streamWriter.WriteLine("            <p>Sunset: " & HtmlWeatherNode(xmlDayNode, "suns") & "</p>")
                End If
                streamWriter.WriteLine("          </td></tr></table>")
                ' Closes the night cell and the day's row, so each loop pass leaves the table
                ' ready for the next heading row.
                streamWriter.WriteLine("      </td></tr>")
            Next
        End If
        streamWriter.WriteLine("  </table>")
		
        ' The links section appears only when GetWeatherNode returns non-empty text for the
        ' lnks/link path.
        If GetWeatherNode(xmlLocation, "lnks/link") <> "" Then
            streamWriter.WriteLine("  <div class=""bigSpacer"" ><p>&nbsp;</p></div>")
            streamWriter.WriteLine("  <table class=""mainSection"">")
            streamWriter.WriteLine("    <tr><td><h2>Promotional links</h2></td></tr>")
            streamWriter.WriteLine("    <tr><td>Supplied here to meet the Weather Channel's terms for providing free feeds</td></tr>")
            streamWriter.WriteLine("    <tr><td>Featured on Weather.com<sup>®</sup>:</td></tr>")
            For Each xmlNode In xmlLocation.SelectNodes("lnks/link")
                ' The pos attribute is parsed with CDbl, and only links at positions up to 3 are
                ' listed.
                If CDbl(xmlNode.Attributes("pos").Value) <= 3 Then
                    Dim linkUri As Uri = Nothing
                    ' Only absolute http or https addresses are written, and any other value is
                    ' skipped without a row. The address text is encoded before going into the
                    ' href.
                    If Uri.TryCreate(GetWeatherNode(xmlNode, "l"), UriKind.Absolute, linkUri) AndAlso (linkUri.Scheme = Uri.UriSchemeHttp OrElse linkUri.Scheme = Uri.UriSchemeHttps) Then
                        ' The ampersand before par is written as &amp; because it sits inside an
                        ' attribute value.
                        streamWriter.WriteLine("    <tr><td><a href=""" & HtmlWeatherNode(xmlNode, "l") & "&amp;par=YOUR_PARTNER_ID"">" & HtmlWeatherNode(xmlNode, "t") & "</a></td></tr>")
                    End If
                End If
            Next
            streamWriter.WriteLine("  </table>")
            streamWriter.WriteLine("  <div class=""bigSpacer"" ><p>&nbsp;</p></div>")
        End If
        streamWriter.WriteLine("</body>")
        streamWriter.WriteLine("</html>")
		
        Finally
            ' Closing flushes the writer and releases the file, which must happen before
            ' Process.Start or the Browser control reads it.
            streamWriter.Close()
        End Try
		
        ' The useExternalBrowser setting chooses between the system's default handler and the
        ' embedded Browser control.
        If useExternalBrowser Then
            Try
                ' Starting a document path opens it with its associated application. Any exception
                ' is shown in a message box so that it does not propagate out of ShowWeather.
                Process.Start(Path.Combine(userDirectory, "WeatherDetail.html"))
            Catch ex As Exception
                MessageBox.Show("Problem opening the weather page." & vbCrLf & "Problem is: " & ex.Message, "Web page problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            ' The embedded control loads the local file, and focus moves to it so the page can be
            ' scrolled with the keyboard.
            Browser.Navigate(Path.Combine(userDirectory, "WeatherDetail.html"))
            Browser.Focus()
        End If
		
    End Sub

    ''' <summary>
    ''' Encodes the result of GetWeatherNode for use as text in the page. It is used in the branches
    ''' that show a value as written, while converted numbers are formatted from the raw value.
    ''' </summary>
    Private Function HtmlWeatherNode(ByVal xmlNode As XmlNode, ByVal nodePath As String) As String
        Return System.Net.WebUtility.HtmlEncode(GetWeatherNode(xmlNode, nodePath))
    End Function
End Class
