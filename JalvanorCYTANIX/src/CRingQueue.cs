using System;

namespace Jalvanor.Communication
{
	/// <summary>
	/// First-in first-out queue of fixed capacity kept in a ring buffer.
	/// </summary>
	public class CRingQueue<T>
	{
		#region Members

		private T[] m_aItems;
		private int m_nHead;
		private int m_nCount;

		#endregion

		#region Construction

		/// <summary>
		/// Creates an empty queue holding at most Capacity items.
		/// </summary>
		public CRingQueue(int Capacity)
		{
			m_aItems = new T[Capacity];
		}

		#endregion

		#region Queue

		/// <summary>
		/// Number of items in the queue.
		/// </summary>
		public int Count
		{
			get { return m_nCount; }
		}

		/// <summary>
		/// Removes all items.
		/// </summary>
		public void Clear()
		{
			m_nHead = 0;
			m_nCount = 0;
		}

		/// <summary>
		/// Adds an item at the end; when the queue is full the oldest item is dropped instead of throwing.
		/// </summary>
		public void EnqueueNoException(T Item)
		{
			m_aItems[(m_nHead + m_nCount) % m_aItems.Length] = Item;
			if (m_nCount < m_aItems.Length)
				m_nCount++;
			else
				m_nHead = (m_nHead + 1) % m_aItems.Length;
		}

		/// <summary>
		/// Removes and returns the oldest item.
		/// </summary>
		public T Dequeue()
		{
			if (m_nCount == 0)
				throw new InvalidOperationException("Queue empty");
			T item = m_aItems[m_nHead];
			m_nHead = (m_nHead + 1) % m_aItems.Length;
			m_nCount--;
			return item;
		}

		#endregion
	}
}
