''' <summary>
''' Packs images of different sizes into one rectangle with a binary tree: each placed image splits
''' its free block into the space to its right and the space below it. When no free block fits, the
''' root grows right or down, whichever keeps the result closer to a square; with a width limit it
''' only grows down.
''' </summary>
Public Module ImagePacking

	Public Class BlockInfo
		Public Used As Boolean
		Public Image As Image
		Public X As Integer
		Public Y As Integer
		Public Width As Integer
		Public Height As Integer
		Public Right As BlockInfo
		Public Down As BlockInfo
	End Class

	''' <summary>
	''' A targetWidth of 0 or less means no width limit.
	''' </summary>
	Public Function GeneratePacking(ByVal images As List(Of Image), ByVal targetWidth As Integer) As BlockInfo
		Return GeneratePacking(images, targetWidth > 0, targetWidth)
	End Function

	''' <summary>
	''' Images should come sorted by their largest dimension, largest first. The root's Width and
	''' Height are the size of the whole packing; with limitWidth the width is targetWidth, or the
	''' widest image when that is wider.
	''' </summary>
	Public Function GeneratePacking(ByVal images As List(Of Image), ByVal limitWidth As Boolean, ByVal targetWidth As Integer) As BlockInfo
		Dim root As New BlockInfo With {.Width = images(0).Width, .Height = images(0).Height}
		If limitWidth Then root = New BlockInfo With {.Width = Math.Max(targetWidth, images.Max(Function(im) im.Width))}
		For Each img As Image In images
			Dim node As BlockInfo = FindNode(root, img.Width, img.Height)
			If node Is Nothing Then
				root = Grow(root, img.Width, img.Height, limitWidth)
				node = FindNode(root, img.Width, img.Height)
			End If
			node.Used = True
			node.Image = img
			node.Down = New BlockInfo With {.X = node.X, .Y = node.Y + img.Height, .Width = node.Width, .Height = node.Height - img.Height}
			node.Right = New BlockInfo With {.X = node.X + img.Width, .Y = node.Y, .Width = node.Width - img.Width, .Height = img.Height}
		Next
		Return root
	End Function

	Private Function FindNode(ByVal n As BlockInfo, ByVal w As Integer, ByVal h As Integer) As BlockInfo
		If n Is Nothing Then Return Nothing
		If n.Used Then Return If(FindNode(n.Right, w, h), FindNode(n.Down, w, h))
		If w <= n.Width AndAlso h <= n.Height Then Return n
		Return Nothing
	End Function

	Private Function Grow(ByVal root As BlockInfo, ByVal w As Integer, ByVal h As Integer, ByVal limitWidth As Boolean) As BlockInfo
		Dim canRight As Boolean = Not limitWidth AndAlso h <= root.Height
		Dim canDown As Boolean = w <= root.Width
		If canRight AndAlso (Not canDown OrElse root.Height >= root.Width + w OrElse root.Width < root.Height + h) Then
			Return New BlockInfo With {.Used = True, .Width = root.Width + w, .Height = root.Height, .Down = root,
				.Right = New BlockInfo With {.X = root.Width, .Width = w, .Height = root.Height}}
		End If
		Return New BlockInfo With {.Used = True, .Width = root.Width, .Height = root.Height + h, .Right = root,
			.Down = New BlockInfo With {.Y = root.Height, .Width = root.Width, .Height = h}}
	End Function

	''' <summary>
	''' Draws every packed image into bmp, which must be at least the root's size.
	''' </summary>
	Public Sub DrawNodes(ByVal bmp As Bitmap, ByVal n As BlockInfo)
		If n Is Nothing OrElse Not n.Used Then Return
		If n.Image IsNot Nothing Then DrawImage(bmp, n.Image, n.X, n.Y)
		DrawNodes(bmp, n.Right)
		DrawNodes(bmp, n.Down)
	End Sub

	Public Sub DrawImage(ByVal bitmap As Bitmap, ByVal image As Image, ByVal x As Integer, ByVal y As Integer)
		Using g As Graphics = Graphics.FromImage(bitmap)
			g.DrawImage(image, x, y, image.Width, image.Height)
		End Using
	End Sub

End Module
