namespace Brivelin.Preview {
	using System.Runtime.InteropServices;

	/// <summary>
	/// The preview control's COM event (source) interface. keyFlags: 1 left, 2 right, 4 alt,
	/// 8 shift, 16 control.
	/// </summary>
	[ComVisible(true)]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface IBrivelinPreviewEvents {
		void MouseMove( object sender, int x, int y, int keyFlags );
		void MouseDown( object sender, int x, int y, int keyFlags );
		void MouseUp( object sender, int x, int y, int keyFlags );
		void MouseEnter( object sender, int x, int y, int keyFlags );
		void MouseLeave( object sender, int x, int y, int keyFlags );
		void KeyDown( object sender, int keyValue, int keyFlags );
		void KeyUp( object sender, int keyValue, int keyFlags );
		void ObjectPicked( object sender, IObjectPickedEventArgs e );
		void ObjectClicked( object sender, IObjectPickedEventArgs e );
		void ObjectMoved( object sender, IObjectPickedEventArgs e );
		void ObjectBeginMove( object sender, IObjectPickedEventArgs e );
		void ObjectEndMove( object sender, IObjectPickedEventArgs e );
		void ObjectAdded( object sender, IObjectPickedEventArgs e );
		void ObjectSnapped( object sender, IObjectPickedEventArgs e );
		void SnapPointAdded( object sender, ISnapPointAddedEventArgs e );
		void MeasurementAdded( object sender, IMeasurementAddedEventArgs e );
		void RaytraceProgressAbort( object sender, IRaytraceProgressEventArgs e );
	}
}
