/*
 * Imports native helpers from PocketOutlook.dll for starting an application at a set time or on a
 * system event, creating a named mutex, launching an application and setting the system power
 * state.
 */
using System.Runtime.InteropServices;

namespace BrasaVan
{
	/// <summary>
	/// Description of PoomRunAppAtTime.
	/// </summary>
	public class PoomRunAppAtTime
	{
		[DllImport("PocketOutlook.dll")]
		public static extern int __CeRunAppAtTime( string appname, int a1, int a2, int a3, int a4, int a5, int a6, int a7, int a8);
		[DllImport("PocketOutlook.dll")]
		public static extern int __CeClearRunAppAtTime( string appname );
		/// <summary>
		/// Takes the application path and an event number, in the numbering that EventType below
		/// lists.
		/// </summary>
		[DllImport("PocketOutlook.dll")]
		public static extern int __CeRunAppAtEvent( string appname, int the_event );
		/// <summary>
		/// The ref flag lets the native side report back whether the named mutex already existed.
		/// </summary>
		[DllImport("PocketOutlook.dll")]
		public static extern int __CreateMutex( string MutexName, ref bool exists );
		[DllImport("PocketOutlook.dll")]
		public static extern int __RunApp( string app, string arg );
		[DllImport("PocketOutlook.dll")]
		public static extern void __SetSystemPowerState( int state );
		
		/// <summary>
		/// Members take implicit values counting up from zero in the listed order, so the order
		/// must not change.
		/// </summary>
		private enum EventType {
			NOTIFICATION_EVENT_NONE				,
			NOTIFICATION_EVENT_TIME_CHANGE      ,
			NOTIFICATION_EVENT_SYNC_END			,
			NOTIFICATION_EVENT_ON_AC_POWER     	,
			NOTIFICATION_EVENT_OFF_AC_POWER    	,
			NOTIFICATION_EVENT_NET_CONNECT      ,
			NOTIFICATION_EVENT_NET_DISCONNECT  	,
			NOTIFICATION_EVENT_DEVICE_CHANGE    ,
			NOTIFICATION_EVENT_IR_DISCOVERED    ,
			NOTIFICATION_EVENT_RS232_DETECTED   ,
			NOTIFICATION_EVENT_RESTORE_END		,
			NOTIFICATION_EVENT_WAKEUP			,
			NOTIFICATION_EVENT_TZ_CHANGE		,
			NOTIFICATION_EVENT_MACHINE_NAME_CHANGE
		};
		
		/// <summary>
		/// Holds no state; every useful member is a static import.
		/// </summary>
		public PoomRunAppAtTime()
		{
		}

	}
}
