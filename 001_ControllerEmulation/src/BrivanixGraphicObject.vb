Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
''' <summary>
''' Base definition of a Brivanix Object.
''' </summary>
''' <remarks>
''' <para>You should typically subclass BrivanixGraphicObject when 
''' creating a new object in order to add some specific behavior. 
''' In addition, you should implement the following methods:</para>
''' 
''' <list type="number">
''' <item><see cref="Draw(Graphics,Single,Single)"/></item>
''' <item><see cref="DrawSelected"/></item>
''' <item><see cref="DrawHightlighted"/></item>
''' <item><see cref="DrawInProgress(Graphics,Single,EmuGraphicStyle)" /></item>
''' <item><see cref="HitTest(PointF)"/></item>
''' <item><see cref="HitTest(RectangleF)"/></item>
''' <item><see cref="RotateObject(Single,PointF)"/></item>
''' </list>
''' 
'''<para>Finally, implement the <see cref="Clone"/> method, which 
'''returns a copy of the invoking object.</para>
''' </remarks>
<Serializable()>Partial Public MustInherit Class BrivanixGraphicObject
	Implements ICloneable

	Dim _id As Integer

	'----------------------------------------------------------------
	'-----   Drawing Methods
	'----------------------------------------------------------------
	''' <summary>
	''' Rotates a an object about a given point.
	''' </summary>
	''' <param name="rotVal">Angle of rotation</param>
	''' <param name="rotPt">Point about which to rotate</param>
	Public MustOverride Sub RotateObject(ByVal rotVal As Single, ByVal rotPt As PointF)

	''' <summary>
	''' Notifies an object that it is being selected.
	''' </summary>
	''' <param name="g">The <see cref="System.Drawing.Graphics"/> object to draw on.</param>
	''' <seealso cref="DrawInProgress"></seealso>
	''' <seealso cref="Draw"/>
	Public MustOverride Sub DrawSelected(ByVal g As Graphics)
	''' <summary>
	''' Notifies an object that it is highlighted (the mouse is hovering over the object).
	''' </summary>
	''' <param name="g">The <see cref="System.Drawing.Graphics"/> object to draw on.</param>
	''' <seealso cref="DrawInProgress"></seealso>
	''' <seealso cref="Draw"/>
	Public MustOverride Sub DrawHightlighted(ByVal g As Graphics)
	''' <summary>
	''' Draws the object as it is being defined
	''' </summary>
	''' <param name="g">The <see cref="System.Drawing.Graphics"/> object to draw on.</param>
	''' <param name="scaleVal">The current scale value (usually 1 if you're scaling content).</param>
	''' <param name="grProps">The graphical properties objects using which 
	''' the object should draw.</param>
	''' <seealso cref="Draw"/>
	Public MustOverride Sub DrawInProgress(ByVal g As Graphics, ByVal scaleVal As Single, ByVal grProps As EmuGraphicStyle)
	''' <summary>
	''' Draws the object with the specified scale values for x and y.
	''' </summary>
	''' <param name="g">The <see cref="System.Drawing.Graphics"/> object to draw on.</param>
	''' <param name="xScale">The current x-scale value</param>
	''' <param name="yScale">The current y-scale value</param>
	''' <seealso cref="DrawInProgress"></seealso>
	Public MustOverride Sub Draw(ByVal g As Graphics, ByVal xScale As Single, ByVal yScale As Single)

	'---------------------------
	'-----  Cloneable
	'---------------------------
	''' <summary>
	''' Returns a copy of the invoking object.
	''' </summary>
	''' <returns>A copy of the invoking object.</returns>
	Public MustOverride Function Clone() As Object Implements System.ICloneable.Clone

	''' <summary>
	''' Gets or sets the text property for an object.  This property is primarily used for convenience.
	''' </summary>
	''' <value>String</value>
	Public Property Text() As String = vbNullString

	''' <summary>
	''' Gets a reference to the underlying object.  This property
	''' can be used to point to your own classes. See <see cref="EmuGraphicText">EmuGraphicText</see>
	''' object for more information.
	''' </summary>
	''' <value>Any class, Object data type.</value>
	Public Property ObjectRef() As Object

	''' <summary>
	''' Gets or sets the associated <see cref="System.Drawing.Image">Image</see>
	'''  of an object.  See <see cref="EmuGraphicPicture">EmuGraphicPicture</see> object
	'''  for usage information.
	''' </summary>
	''' <value>A System.Drawing.Image object</value>
	Public Property Image() As System.Drawing.Image

	''' <summary>
	''' Gets or sets the in-progress properties for the object.
	''' </summary>
	''' <value>An <see cref="EmuGraphicStyle"></see> object.</value>
	''' <remarks>Good practice is to have the object reference its parent 
	''' <see cref="BrivanixGraphicObjects"></see> property to reference the current 
	''' <see cref="Editor.InProgressGraphicProps"></see></remarks>
	Public Property InProgressGraphicProperties() As EmuGraphicStyle

	''' <summary>
	''' Gets or sets the name of the object.
	''' </summary>
	''' <value>A string containing the name of the object instance.</value>
	''' <remarks>Name is primarily meant for code.
	''' </remarks>
	Public Property Name() As String

	''' <summary>
	''' Returns true if the specified point is contained by the invoking object.
	''' </summary>
	''' <param name="ptIn">A Point object</param>
	Public Function IsAt(ByVal ptIn As System.Drawing.PointF) As Boolean
		' The check goes through the overridable HitTest(PointF), so a subclass that replaces
		' HitTest also changes what IsAt reports.
		If Me.HitTest(ptIn) Then
			Return True
		End If
		Return False

	End Function

	''' <summary>
	''' Gets or sets whether an object's position can be modified.  
	''' This property is primarily meant
	''' to prevent an object from being moved.
	''' </summary>
	''' <value>True or False</value>
	Public Property LockPosition() As Boolean = False

	Dim _drawn As Boolean
	''' <summary>
	''' Gets or sets whether the object has been drawn.
	''' </summary>
	''' <value>Boolean</value>
	Public Property Drawn() As Boolean


		Get
			Return _drawn
		End Get
		Set(ByVal value As Boolean)
			_drawn = value
		End Set
	End Property

	'=== Rectangle
	''' <summary>
	''' Gets or sets the bounding rectangle of an object (not including the selection rectangle).
	''' </summary>
	''' <value>A .NET <see cref="System.Drawing.RectangleF"></see> object.</value>
	''' <remarks>The property is primarily meant for convenience.
	''' </remarks>
	Public Overridable Property Rectangle() As RectangleF
		Get
			' This returns the rectangle last assigned through this property. X, Y, Width, Height,
			' SetPosition and SetSize write separate fields, so changes made through them do not
			' show up here until Rectangle is set again.
			Return _Rect

		End Get
		Set(ByVal value As RectangleF)
			_Rect = value
			' The new bounds are copied through the overridable X, Y, Width and Height setters, so
			' any subclass logic in those setters runs here as well.
			Me.X = value.Left
			Me.Y = value.Top
			Me.Width = value.Width
			Me.Height = value.Height
		End Set
	End Property

	Dim _Rect As RectangleF

	'=== Key
	''' <summary>
	''' Gets or sets the key of an object.
	''' </summary>
	''' <value>A <see cref="String">String</see> object.</value>
	Public Property Key() As String

	'=== IsSelected
	Dim _IsSelected As Boolean
	''' <summary>
	''' Gets or sets the selection state of the object.
	''' </summary>
	''' <value>Boolean</value>
	''' <remarks>Don't set this property manually- instead use 
	''' the <see cref="BrivanixGraphicObjects.Selected">Selected</see>
	'''  property.</remarks>
	Public Property IsSelected() As Boolean

		Get
			Return _IsSelected
		End Get
		Set(ByVal Value As Boolean)
			_IsSelected = Value
		End Set
	End Property

	'=== Parent
	Dim _parent As BrivanixGraphicObjects
	''' <summary>
	''' Returns the parent of an object.
	''' </summary>
	''' <value>A <see cref="BrivanixGraphicObjects"></see> object.</value>
	Public Property Parent() As BrivanixGraphicObjects
		Get
			Return _parent
		End Get
		Set(ByVal value As BrivanixGraphicObjects)
			_parent = value

		End Set
	End Property

	'=== Bound
	'''<summary>
	''' returns the bounding rectangle of an object.
	''' </summary>
	''' <param name="xmin">xmin object</param>
	''' <param name="ymin">ymin object</param>
	''' <param name="xmax">xmax object</param>
	''' <param name="ymax">ymax object</param>
	''' <remarks>You should probably use <see cref="Rectangle"></see> instead of this.</remarks>
	Public Sub Bound(ByRef xmin As Single, ByRef ymin As Single, ByRef xmax As Single, ByRef ymax As Single)
		' These values come from the Rectangle property, not from the position and size fields. An
		' object moved only through SetPosition still reports its last assigned Rectangle here.
		xmin = Rectangle.Left
		xmax = Rectangle.Right
		ymin = Rectangle.Top
		ymax = Rectangle.Bottom
	End Sub
	'=== Hit Tests
	''' <summary>
	''' Hit test method which returns true if the given point lies on the object.
	''' </summary>
	''' <param name="pt">The <see cref="System.Drawing.PointF">Point</see> object.</param>
	''' <returns>Boolean</returns>
	Public Overridable Function HitTest(ByVal pt As System.Drawing.PointF) As Boolean

		'build a graphics path
		Using m_path As New GraphicsPath, m As New Matrix
		' The test shape is built from X, Y, Width and Height, not from Rectangle. Rotation is in
		' degrees and turns the shape about its top-left corner (X, Y), not its center, and a
		' rotation of 0 leaves the matrix as identity. For example, a 10 x 10 item at 0,0 rotated
		' 90 degrees covers x from -10 to 0, so the point (5, 5) misses it.
		m_path.AddRectangle(New RectangleF(X, Y, Width, Height))
		'rotate the path at x,y
		If Rotation <> 0.0F Then m.RotateAt(Rotation, New PointF(X, Y), MatrixOrder.Append)
		'transform the path
		m_path.Transform(m)
		'check if the point is within the path
		Return m_path.IsVisible(pt)
		End Using

	End Function

	''' <summary>
	''' Hit test method which returns true if the given <see cref="System.Drawing.RectangleF"></see> 
	''' lies on the object.
	''' </summary>
	''' <param name="rect">The <see cref="System.Drawing.RectangleF">rect</see> object.</param>
	''' <returns>Boolean</returns>
	Public Overridable Function HitTest(ByVal rect As System.Drawing.RectangleF) As Boolean

		'build a graphics path
		Using m_path As New GraphicsPath, m As New Matrix
		' This builds the same rotated rectangle as the point test, about the top-left corner.
		m_path.AddRectangle(New RectangleF(X, Y, Width, Height))
		'rotate the path at x,y
		If Rotation <> 0.0F Then m.RotateAt(Rotation, New PointF(X, Y), MatrixOrder.Append)
		'transform the path
		m_path.Transform(m)
		' For a rotated item these are the axis-aligned bounds of the turned shape. A 10 x 10 item
		' at 0,0 rotated 45 degrees gives bounds of about -7.07, 0, 14.14 wide and 14.14 high.
		Dim rc As RectangleF = m_path.GetBounds
		' The result is true only when the given rectangle fully encloses those bounds. A
		' rectangle that merely overlaps the item, or sits inside it, returns False, which suits
		' rubber-band selection.
		Return rect.Contains(rc)
		End Using

	End Function

	'----------------------------
	'           Sizing
	'---------------------------

	Protected Sub New()
		' With no size given the object sizes itself.
		Me.AutoSize = True
	End Sub

	Protected Sub New(ByVal a As PointF)
		' Position is set after the parameterless constructor has run, so it replaces whatever
		' position that constructor set.
		Me.New()
		SetPosition(a)
		' LastPosition starts at the creation point rather than at the default 0,0.
		LastPosition = a

	End Sub
	Protected Sub New(ByVal a As PointF, ByVal b As SizeF)

		' This chains to the point constructor, which sets the position and LastPosition first.
		Me.New(a)
		SetSize(b)
		' An explicit size was given, so AutoSize is turned off after the size is stored.
		Me.AutoSize = False

	End Sub
	Protected Sub New(ByVal a As PointF, ByVal deg As Single)
		Me.New()
		SetPosition(a)
		LastPosition = a
		' The value goes through the Rotation setter, so an angle beyond plus or minus 360 is
		' adjusted once on the way in.
		Me.Rotation = deg

	End Sub

	Protected Sub New(ByVal a As PointF, ByVal b As SizeF, ByVal c As Single)
		' The chained constructor already sets the position, LastPosition and rotation; this one
		' adds the size and switches AutoSize off.
		Me.New(a, c)

		LastPosition = a
		SetSize(b)
		Me.AutoSize = False
	End Sub

	'-----   General Graphic properties

	''' <summary>
	''' Gets or sets the graphic properties (pen, brush, group type, etc).
	''' </summary>
	''' <value>An <see cref="EmuGraphicStyle">EmuGraphicStyle</see> object.</value>
	''' <remarks>The GraphicProperties you set may or may not be used 
	''' by the object, depending on whether the object implements them.</remarks>
	Public Overridable Property GraphicProperties() As EmuGraphicStyle

	Dim _autosize As Boolean
	''' <summary>
	''' True if the object has no size.
	''' </summary>
	''' <value>Boolean. True if the object has no specific size.</value>
	Public Overridable Property AutoSize() As Boolean
		Get
			Return _autosize
		End Get
		Set(ByVal value As Boolean)
			If value <> _autosize Then
				_autosize = value
			End If
		End Set
	End Property


	'-----   X and Y position

	Dim _pos As PointF
	''' <summary>
	''' Gets or sets the X position of an object.
	''' </summary>
	''' <value>Single. The object's X position (upper-left corner of the bounding object).</value>
	''' <remarks>Unless the position is locked (see <see cref="LockPosition"></see>), you can move an object 
	''' by setting its position. This property provides direct low-level access to an object's position.
	''' </remarks>
	Public Overridable Property X() As Single
		Get
			Return _pos.X
		End Get
		Set(ByVal Value As Single)
			_pos.X = Value
		End Set
	End Property


	''' <summary>
	''' Gets or sets the Y position of an object.
	''' </summary>
	''' <value>Single. The object's Y position (upper-left corner of the bounding object).</value>
	''' <remarks>Unless the position is locked (see <see cref="LockPosition"></see>), you can move an object 
	''' by setting its position. This property provides direct low-level access to an object's position.
	''' </remarks>
	Public Overridable Property Y() As Single
		Get
			Return _pos.Y
		End Get
		Set(ByVal Value As Single)
			_pos.Y = Value
		End Set
	End Property

	''' <summary>
	''' Returns the object's current position.
	''' </summary>
	''' <returns>A .NET System.Drawing.PointF object</returns>
	Public Overridable Function GetPosition() As PointF
		Dim m As New PointF(_pos.X, _pos.Y)
		Return m
	End Function

	''' <summary>
	''' Sets the object's current position.
	''' </summary>
	''' <param name="Value">A .NET System.Drawing.PointF object containing the new position of the object.</param>
	Public Overridable Sub SetPosition(ByVal Value As PointF)
		_pos = Value
	End Sub

	'-----   Height and Width
	Dim _size As SizeF
	''' <summary>
	''' Gets or sets the height of the object.
	''' </summary>
	''' <value>Single. The height of the object.</value>
	''' <remarks>If <see cref="AutoSize"></see> is False, changing this property will change the object's height.</remarks>
	Public Overridable Property Height() As Single
		Get
			Return _size.Height
		End Get
		Set(ByVal value As Single)
			_size.Height = value
		End Set
	End Property

	''' <summary>
	''' Gets or sets the width of the object.
	''' </summary>
	''' <value>Single. The width of the object.</value>
	''' <remarks>If <see cref="AutoSize"></see> is False, changing this property will change the object's width.</remarks>
	Public Overridable Property Width() As Single
		Get
			Return _size.Width
		End Get
		Set(ByVal Value As Single)
			_size.Width = Value
		End Set
	End Property

	''' <summary>
	''' Sets the size of the object
	''' </summary>
	''' <param name="Value">A .NET System.Drawing.SizeF object containing the new size of the graphics object.</param>
	Public Overridable Sub SetSize(ByVal Value As SizeF)
		_size = Value
	End Sub

	''' <summary>
	''' Gets the size of an object.
	''' </summary>
	''' <returns>A .NET System.Drawing.SizeF object containing the object's current size.</returns>
	Public Overridable Function GetSize() As SizeF
		Dim m As New SizeF(_size.Width, _size.Height)
		Return m
	End Function

	'---------------------------
	'       Rotation
	'---------------------------


	''' <summary>
	''' Gets or sets the last rotation of an object.
	''' </summary>
	''' <value>Single. The last rotation done of the object.</value>
	Public Overridable Property LastRotation() As Single
		Get
			Return _lastRot
		End Get
		Set(ByVal Value As Single)
			_lastRot = Value
		End Set
	End Property

	Dim _lastRot As Single

	''' <summary>
	''' Gets or sets the last rectangle of an object.
	''' </summary>
	''' <value>A .NET System.Drawing.RectangleF object containing the previous size and location of the grpahic object.</value>
	''' <remarks>Intended for internal use by a display object.</remarks>
	Public Overridable Property LastRectangle() As RectangleF
		Get
			Return _lastRect
		End Get
		Set(ByVal Value As RectangleF)
			_lastRect = Value
		End Set
	End Property
	Dim _lastRect As RectangleF

	''' <summary>
	''' Gets or sets the last position of a graphics object.
	''' </summary>
	''' <value>A System.Drawing.PointF object containing the previous location of the object.</value>
	Public Overridable Property LastPosition() As PointF
		Get
			Return _lastPos
		End Get
		Set(ByVal Value As PointF)
			_lastPos = Value
		End Set
	End Property

	''' <summary>
	''' Stores the last position.  Used when creating objects with multiple sections (such as lines).
	''' </summary>
	Dim _lastPos As PointF


	'Rotation
	Dim _rotation As Single
	''' <summary>
	''' Gets or sets the rotation angle of an object.
	''' </summary>
	''' <value>Single. The angle of rotation for the current object.</value>
	Public Overridable Property Rotation() As Single
		Get
			Return _rotation
		End Get
		Set(ByVal Value As Single)
			'Make sure rotation is negative or positive
			Select Case Value
				' One full turn is taken off or added back a single time. 400 is stored as 40 and
				' -400 as -40, while 360, -360 and anything between them are kept as given.
				Case Is > 360
					_rotation = Value - 360
				Case Is < -360
					_rotation = Value - -360
				Case Else
					_rotation = Value
			End Select
		End Set
	End Property


End Class
