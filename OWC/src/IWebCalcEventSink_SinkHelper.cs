/*
 * Receives spreadsheet events through the IWebCalcEventSink interface and relays each one to the
 * delegate stored in the public field of the same event name. Every interface method checks only
 * its own field. When that field is set, it passes the SpreadsheetEventInfo argument straight to
 * the delegate. When the field is null, the event is dropped silently. The delegate fields are the
 * only state, so whoever holds the helper picks which events are heard by assigning or clearing
 * them.
 */
using System.Runtime.InteropServices;

namespace OWC
{
	/// <summary>
	/// ClassInterfaceType.None stops COM from generating a class interface, so COM clients reach
	/// this type only through IWebCalcEventSink; FHidden hides it in type library browsers.
	/// </summary>
	[System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
	[System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
	public sealed class IWebCalcEventSink_SinkHelper : IWebCalcEventSink 
	{
		public int m_dwCookie;
		/// <summary>
		/// One field per event; a multicast delegate here would run every handler it chains. They
		/// are public so the owner can attach and detach handlers directly, and null means that
		/// event is ignored.
		/// </summary>
		public IWebCalcEventSink_BeforeCommandEventHandler m_BeforeCommandDelegate;
		public IWebCalcEventSink_CalculateEventHandler m_CalculateDelegate;
		public IWebCalcEventSink_CancelEditEventHandler m_CancelEditDelegate;
		public IWebCalcEventSink_ChangeEventHandler m_ChangeDelegate;
		public IWebCalcEventSink_ClickEventHandler m_ClickDelegate;
		public IWebCalcEventSink_CommandEventHandler m_CommandDelegate;
		public IWebCalcEventSink_DblClickEventHandler m_DblClickDelegate;
		public IWebCalcEventSink_EndEditEventHandler m_EndEditDelegate;
		public IWebCalcEventSink_KeyDownEventHandler m_KeyDownDelegate;
		public IWebCalcEventSink_KeyPressEventHandler m_KeyPressDelegate;
		public IWebCalcEventSink_KeyUpEventHandler m_KeyUpDelegate;
		public IWebCalcEventSink_MouseDownEventHandler m_MouseDownDelegate;
		public IWebCalcEventSink_MouseOutEventHandler m_MouseOutDelegate;
		public IWebCalcEventSink_MouseOverEventHandler m_MouseOverDelegate;
		public IWebCalcEventSink_MouseUpEventHandler m_MouseUpDelegate;
		public IWebCalcEventSink_SelectionChangeEventHandler m_SelectionChangeDelegate;
		public IWebCalcEventSink_SelectionChangingEventHandler m_SelectionChangingDelegate;
		public IWebCalcEventSink_StartEditEventHandler m_StartEditDelegate;
		public IWebCalcEventSink_ViewChangeEventHandler m_ViewChangeDelegate;

		// Constructor
		internal IWebCalcEventSink_SinkHelper()
		{
			// Starts with the cookie at zero and every delegate null, so no event reaches a
			// handler until some field is assigned.
			m_dwCookie = 0;
			m_BeforeCommandDelegate = null;
			m_CalculateDelegate = null;
			m_CancelEditDelegate = null;
			m_ChangeDelegate = null;
			m_ClickDelegate = null;
			m_CommandDelegate = null;
			m_DblClickDelegate = null;
			m_EndEditDelegate = null;
			m_KeyDownDelegate = null;
			m_KeyPressDelegate = null;
			m_KeyUpDelegate = null;
			m_MouseDownDelegate = null;
			m_MouseOutDelegate = null;
			m_MouseOverDelegate = null;
			m_MouseUpDelegate = null;
			m_SelectionChangeDelegate = null;
			m_SelectionChangingDelegate = null;
			m_StartEditDelegate = null;
			m_ViewChangeDelegate = null;
		}

		/// <summary>
		/// The handler runs synchronously on the caller's thread, and any exception it throws
		/// propagates back to whoever called BeforeCommand.
		/// </summary>
		public void BeforeCommand(SpreadsheetEventInfo eventInfo)
		{
			if (m_BeforeCommandDelegate!= null)
			{
				m_BeforeCommandDelegate(eventInfo);
				return;
			}

		}
		/// <summary>
		/// Same pattern as every other event: while m_CalculateDelegate is null, a Calculate call
		/// returns without effect.
		/// </summary>
		public void Calculate(SpreadsheetEventInfo eventInfo)
		{
			if (m_CalculateDelegate!= null)
			{
				m_CalculateDelegate(eventInfo);
				return;
			}

		}
		public void CancelEdit(SpreadsheetEventInfo eventInfo)
		{
			if (m_CancelEditDelegate!= null)
			{
				m_CancelEditDelegate(eventInfo);
				return;
			}

		}
		public void Change(SpreadsheetEventInfo eventInfo)
		{
			if (m_ChangeDelegate!= null)
			{
				m_ChangeDelegate(eventInfo);
				return;
			}

		}
		public void Click(SpreadsheetEventInfo eventInfo)
		{
			if (m_ClickDelegate!= null)
			{
				m_ClickDelegate(eventInfo);
				return;
			}

		}
		public void Command(SpreadsheetEventInfo eventInfo)
		{
			if (m_CommandDelegate!= null)
			{
				m_CommandDelegate(eventInfo);
				return;
			}

		}
		/// <summary>
		/// Each event goes only to its own field: with only m_ClickDelegate set, a DblClick call
		/// still does nothing.
		/// </summary>
		public void DblClick(SpreadsheetEventInfo eventInfo)
		{
			if (m_DblClickDelegate!= null)
			{
				m_DblClickDelegate(eventInfo);
				return;
			}

		}
		public void EndEdit(SpreadsheetEventInfo eventInfo)
		{
			if (m_EndEditDelegate!= null)
			{
				m_EndEditDelegate(eventInfo);
				return;
			}

		}
		public void KeyDown(SpreadsheetEventInfo eventInfo)
		{
			if (m_KeyDownDelegate!= null)
			{
				m_KeyDownDelegate(eventInfo);
				return;
			}

		}
		public void KeyPress(SpreadsheetEventInfo eventInfo)
		{
			if (m_KeyPressDelegate!= null)
			{
				m_KeyPressDelegate(eventInfo);
				return;
			}

		}
		public void KeyUp(SpreadsheetEventInfo eventInfo)
		{
			if (m_KeyUpDelegate!= null)
			{
				m_KeyUpDelegate(eventInfo);
				return;
			}

		}
		public void MouseDown(SpreadsheetEventInfo eventInfo)
		{
			if (m_MouseDownDelegate!= null)
			{
				m_MouseDownDelegate(eventInfo);
				return;
			}

		}
		public void MouseOut(SpreadsheetEventInfo eventInfo)
		{
			if (m_MouseOutDelegate!= null)
			{
				m_MouseOutDelegate(eventInfo);
				return;
			}

		}
		public void MouseOver(SpreadsheetEventInfo eventInfo)
		{
			if (m_MouseOverDelegate!= null)
			{
				m_MouseOverDelegate(eventInfo);
				return;
			}

		}
		public void MouseUp(SpreadsheetEventInfo eventInfo)
		{
			if (m_MouseUpDelegate!= null)
			{
				m_MouseUpDelegate(eventInfo);
				return;
			}

		}
		public void SelectionChange(SpreadsheetEventInfo eventInfo)
		{
			if (m_SelectionChangeDelegate!= null)
			{
				m_SelectionChangeDelegate(eventInfo);
				return;
			}

		}
		/// <summary>
		/// SelectionChanging and SelectionChange use separate fields, so a handler attached to one
		/// never receives the other.
		/// </summary>
		public void SelectionChanging(SpreadsheetEventInfo eventInfo)
		{
			if (m_SelectionChangingDelegate!= null)
			{
				m_SelectionChangingDelegate(eventInfo);
				return;
			}

		}
		public void StartEdit(SpreadsheetEventInfo eventInfo)
		{
			if (m_StartEditDelegate!= null)
			{
				m_StartEditDelegate(eventInfo);
				return;
			}

		}
		/// <summary>
		/// Like every forwarding method it returns void, so no result from the handler is passed
		/// back to the caller.
		/// </summary>
		public void ViewChange(SpreadsheetEventInfo eventInfo)
		{
			if (m_ViewChangeDelegate!= null)
			{
				m_ViewChangeDelegate(eventInfo);
				return;
			}

		}
	}
}
