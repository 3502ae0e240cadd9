Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

''' <summary>
''' Builds an admin listing page of promotion items for the list chosen by the "tipo" query value,
''' rebuilding the whole table on every request, postbacks included. Page_Load fetches the rows
''' through obj_Promocion.Lista and adds two header rows followed by one detail row per record to
''' tbl_Lista. Each row carries edit and delete links to Promocion_Nuevo.aspx, and the header
''' carries an insert link; all three pass the encoded tipo along. Button1 sends the user back to
''' the parent index page.
''' </summary>
Public Class Admin_Promocion
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents Head1 As HtmlHead
    Protected WithEvents tbl_Lista As Table
    Protected WithEvents Button1 As Button
    Protected WithEvents form1 As HtmlForm

    ''' <summary>
    ''' One instance per page object, used only by Page_Load to fetch the list.
    ''' </summary>
    Dim obj_Promocion As New cls_Promocion

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim objData As DataSet
        ' The raw tipo value goes to Lista; only the first table of the returned DataSet is read
        ' below.
        objData = obj_Promocion.Lista(Request.Item("tipo"))

        ' Encoding runs URL first, then HTML, because the value lands in a query string inside a
        ' single-quoted href. For example, "a b&c" becomes "a+b%26c".
        Dim tipoUrl As String = Server.HtmlEncode(Server.UrlEncode(Request.Item("tipo")))

        Dim rwCalendario As DataRow
        Dim rowT_Cabeza, rowT As TableRow
        Dim celda1, celda2, celda3, celda4, celdaC As TableCell

        rowT_Cabeza = New TableRow()
        rowT_Cabeza.CssClass = "CabezaLista"
        celdaC = New TableCell()
        With celdaC
            ' Only the exact value "Calendario" gets the calendar caption; any other value,
            ' including a missing one, shows the news caption.
            If Request.Item("tipo") = "Calendario" Then .Controls.Add(New LiteralControl("Calendario Home Page")) Else .Controls.Add(New LiteralControl("News Home Page"))
            .ColumnSpan = 4
        End With
        rowT_Cabeza.Cells.Add(celdaC)

        celdaC = New TableCell()
        With celdaC
            .Controls.Add(New LiteralControl("<a href='Promocion_Nuevo.aspx?modo=insert&tipo=" & tipoUrl & "'><img src='../imagenes/Nuevo.gif'></a>"))
            .ColumnSpan = 2
            ' Spanning two rows lets this cell also cover the end of the column-title row, so that
            ' row adds only its four titles.
            .RowSpan = 2
        End With
        rowT_Cabeza.Cells.Add(celdaC)

        Me.tbl_Lista.Rows.Add(rowT_Cabeza)

        rowT = New TableRow()
        celda1 = New TableCell()
        With celda1
            .Controls.Add(New LiteralControl("#"))
            .CssClass = "CabezaLista"
        End With
        rowT.Cells.Add(celda1)

        celda2 = New TableCell()
        With celda2
            .Controls.Add(New LiteralControl("Título"))
            .CssClass = "CabezaLista"
        End With

        rowT.Cells.Add(celda2)


        celda3 = New TableCell()
        With celda3
            .Controls.Add(New LiteralControl("Vinculo"))
            .CssClass = "CabezaLista"
        End With

        rowT.Cells.Add(celda3)


        ' Reusing the variable is harmless because a new cell object is created and the earlier
        ' one stays in the row.
        celda1 = New TableCell()
        With celda1
            .Controls.Add(New LiteralControl("Activo"))
            .CssClass = "CabezaLista"
        End With
        rowT.Cells.Add(celda1)


        Me.tbl_Lista.Rows.Add(rowT)


        '********************************************  SECCION DETALLE   
        For Each rwCalendario In objData.Tables(0).Rows
            rowT = New TableRow()
            celda1 = New TableCell()
            With celda1
                .Controls.Add(New LiteralControl(rwCalendario("cal_Secuencia")))
                .CssClass = "ListaCentro"
            End With

            rowT.Cells.Add(celda1)

            celda2 = New TableCell()
            With celda2
                .Controls.Add(New LiteralControl(Server.HtmlEncode(Convert.ToString(rwCalendario("cal_Titulo")))))
                .CssClass = "Lista"
            End With

            rowT.Cells.Add(celda2)

            celda3 = New TableCell()
            With celda3
                ' A null link still adds an empty cell, so each detail row keeps the same five
                ' cells.
                If Not IsDBNull(rwCalendario("cal_Vinculo")) Then
                    Dim vinculo As String = Server.HtmlEncode(Convert.ToString(rwCalendario("cal_Vinculo")))
                    .Controls.Add(New LiteralControl("<a href='" & vinculo & "'>" & vinculo & "</a>"))
                Else
                    .Controls.Add(New LiteralControl(""))
                End If

                .CssClass = "Lista"
            End With
            rowT.Cells.Add(celda3)

            celda4 = New TableCell()
            With celda4
                ' The cal_Activo value is compared with True to choose between the yes and no
                ' images.
                If rwCalendario("cal_Activo") = True Then
                    .Controls.Add(New LiteralControl("<img src='../imagenes/Si.gif'>"))
                Else
                    .Controls.Add(New LiteralControl("<img src='../imagenes/No.gif'>"))
                End If

                .CssClass = "ListaCentro"
            End With
            rowT.Cells.Add(celda4)

            celdaC = New TableCell()
            With celdaC
                ' The edit and delete links differ only in modo; both pass cal_ID and the same
                ' encoded tipo.
                .Controls.Add(New LiteralControl("<a href='Promocion_Nuevo.aspx?modo=update&ID=" & rwCalendario("cal_ID") & "&tipo=" & tipoUrl & "'><img src='../imagenes/Edit.gif'></a>"))
                .Controls.Add(New LiteralControl("<a href='Promocion_Nuevo.aspx?modo=delete&ID=" & rwCalendario("cal_ID") & "&tipo=" & tipoUrl & "'><img src='../imagenes/Borrar.gif'></a>"))
                .CssClass = "ListaCentro"
            End With
            rowT.Cells.Add(celdaC)

            Me.tbl_Lista.Rows.Add(rowT)
        Next
    End Sub

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The path is relative, so it resolves one folder above this page.
        Response.Redirect("../Index.aspx")
    End Sub

End Class
