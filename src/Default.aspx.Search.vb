' Handles the search button on the default page: it trims the text from `TextBox1`, strips a fixed
' set of characters and keywords, and stores the result in session under "serr". It then rewrites
' the select commands of three data sources (tables vx, ish and vnu) so that each matches the
' search text against many columns. The `restricted` field chooses between two sets of queries.
' Filters by `pop1`–`pop5` are added only when `restricted` is set. Parameter values are not
' assigned here, and the queries take effect only when the data sources are next selected.
Imports System.Web.UI.WebControls

Partial Public Class _Default
    Inherits System.Web.UI.Page
    Protected Sub SearchBase(sender As Object, e As System.EventArgs) Handles Button22.Click
        searchtext = Trim(TextBox1.Text)
        ' Each `Replace` works on the result of the step before it and is case-sensitive, so the
        ' order of steps matters. For example, "-'-" loses its quote here and becomes "--", which
        ' the later step then removes.
        searchtext = Replace(searchtext, "'", "")
        searchtext = Replace(searchtext, "»", "")
        searchtext = Replace(searchtext, "«", "")
        searchtext = Replace(searchtext, "--", "")
        searchtext = Replace(searchtext, "%", "")
        searchtext = Replace(searchtext, "*", "")
        ' Each keyword is removed only with its space and only in all-lowercase or all-uppercase
        ' form. Tracing "ab -- select from" gives "ab  select from" after the "--" step, then "ab
        ' select" after " from". The final "select" has no trailing space, so it stays, as would
        ' "Select ".
        searchtext = Replace(searchtext, " from", "")
        searchtext = Replace(searchtext, " FROM", "")
        searchtext = Replace(searchtext, "select ", "")
        searchtext = Replace(searchtext, "SELECT ", "")
        searchtext = Replace(searchtext, "update ", "")
        searchtext = Replace(searchtext, "UPDATE ", "")
        searchtext = Replace(searchtext, "drop ", "")
        searchtext = Replace(searchtext, "DROP ", "")
        ' Appending an empty string makes the session value an empty string rather than Nothing.
        Session("serr") = searchtext & ""
        ' When `restricted` is False, rows are filtered only by `org` and the search text. The
        ' branch below also limits rows to those whose `pop1`–`pop5` columns equal `@uusa` or
        ' `@adda`.
        If Not restricted Then
            ' Date columns held as text in DD.MM.YYYY form are converted to `datt` and `dkk`. An
            ' empty string becomes 01.01.1900 instead of being passed to `to_date`.
            ' `position(@serch in col)>0` is a case-sensitive substring test, and any one matching
            ' column selects the row. With an empty search text, `position` returns 1, so every
            ' row of the org matches.
            SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otpr)>0 or position(@serch in datish0)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in dresol0)>0 or position(@serch in nashin)>0 or position(@serch in nashdat0)>0 or position(@serch in dsnk0)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in dkk0)>0 or position(@serch in otmet)>0) ORDER BY nom DESC"
            ' Same shape as the vx query, but over the ish table. It uses its own column list,
            ' takes `dsk` from `dsk0`, and orders by `nomis`.
            SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otprav)>0 or position(@serch in vxnom)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in ispol)>0 or position(@serch in dvxo0)>0 or position(@serch in datisp0)>0 or position(@serch in namdok)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in dsk0)>0 or position(@serch in nvxpol)>0 or position(@serch in dpol0)>0 or position(@serch in doppol1)>0 or position(@serch in doppol2)>0 or position(@serch in doppol3)>0 or position(@serch in doppol4)>0) ORDER BY nomis DESC"
            ' Same again for the vnu table, with its own column set that includes `dapo0` and
            ' `poluch`.
            SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otprav)>0 or position(@serch in vxnom)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in ispol)>0 or position(@serch in dsk0)>0 or position(@serch in datisp0)>0 or position(@serch in dapo0)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in poluch)>0) ORDER BY nomis DESC"
        Else
            ' The same vx search, with an extra AND group. It keeps a row when any of `pop1` to
            ' `pop5` equals `@uusa` or `@adda`. If both parameters are null, no equality holds and
            ' nothing is returned.
            SqlDataSource1.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dkk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dkk0, 'DD.MM.YYYY') END) AS dkk, to_number(nmestonah, '9999999999') AS nmm FROM vx WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otpr)>0 or position(@serch in datish0)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in dresol0)>0 or position(@serch in nashin)>0 or position(@serch in nashdat0)>0 or position(@serch in dsnk0)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in dkk0)>0 or position(@serch in otmet)>0) and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nom DESC"
            ' The same ish search, with the same `pop1`–`pop5` restriction appended.
            SqlDataSource2.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM ish WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otprav)>0 or position(@serch in vxnom)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in ispol)>0 or position(@serch in dvxo0)>0 or position(@serch in datisp0)>0 or position(@serch in namdok)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in dsk0)>0 or position(@serch in nvxpol)>0 or position(@serch in dpol0)>0 or position(@serch in doppol1)>0 or position(@serch in doppol2)>0 or position(@serch in doppol3)>0 or position(@serch in doppol4)>0) and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
            ' The same vnu search, with the same `pop1`–`pop5` restriction appended.
            SqlDataSource3.SelectCommand = "SELECT *, (CASE WHEN  datt0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(datt0, 'DD.MM.YYYY') END) AS datt, (CASE WHEN  dsk0='' THEN to_date('01.01.1900', 'DD.MM.YYYY') ELSE to_date(dsk0, 'DD.MM.YYYY') END) AS dsk, to_number(nmestonah, '9999999999') AS nmm FROM vnu WHERE org= @bassa and (position(@serch in nmestonah)>0 or position(@serch in datt0)>0 or position(@serch in nosit)>0 or position(@serch in tip)>0 or position(@serch in otprav)>0 or position(@serch in vxnom)>0 or position(@serch in pol)>0 or position(@serch in tema)>0 or position(@serch in ispol)>0 or position(@serch in dsk0)>0 or position(@serch in datisp0)>0 or position(@serch in dapo0)>0 or position(@serch in mestonah)>0 or position(@serch in dop1)>0 or position(@serch in dop2)>0 or position(@serch in dop3)>0 or position(@serch in dop4)>0 or position(@serch in dop5)>0 or position(@serch in dop6)>0 or position(@serch in poluch)>0) and (pop1= @uusa or pop2= @uusa or pop3= @uusa or pop4= @uusa or pop5= @uusa or pop1= @adda or pop2= @adda or pop3= @adda or pop4= @adda or pop5= @adda) ORDER BY nomis DESC"
        End If
    End Sub
End Class
