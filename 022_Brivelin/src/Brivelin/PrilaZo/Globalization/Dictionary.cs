using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Threading;

namespace Brivelin.PrilaZo.Globalization
{
	/// <summary>
	/// Class used to manage a global dictionary of common texts for multi-language programs.
	/// </summary>
	[ Serializable ]
	public sealed class Dictionary
	{
		/// <summary>
		/// The constructor is private because every member is static and the dictionary is shared
		/// by the whole process.
		/// </summary>
		private Dictionary()
		{
		}

		/// <summary>
		/// The global dictionary - no need to serialize.
		/// </summary>
		private static readonly DictionaryGuidEntryListMap dictionaryGuidEntryListMap = new DictionaryGuidEntryListMap();

		/// <summary>
		/// The current culture LCID is set to the locale that was in effect
		/// when the program first started.
		/// </summary>
		private static int currentCultureLCID = CultureInfo.CurrentCulture.LCID;

		/// <summary>
		/// The mutex used to lock the dictionary from multiple process instances.
		/// </summary>
		private static readonly Mutex dictionaryMutex = new Mutex( false, NS.L( 19425 ) );

		/// <summary>
		/// Gets or sets the current culture LCID.
		/// </summary>
		public static int CurrentCultureLCID
		{
			get
			{
				return ( currentCultureLCID );
			}
			// This sets the locale that every overload without an LCID argument uses, both for
			// lookups and for new entries.
			set
			{
				currentCultureLCID = value;
			}
		}

		/// <summary>
		/// Checks a dictionary entry for null and throws an exception.
		/// Checks to see if the dictionary is empty then adds the new entry.
		/// Otherwise, finds an Entry list with the given Guid, or adds one.
		/// Loops through the entry list to find an entry with the same locale,
		/// or adds one.
		/// Be careful using this function on non-app threads.
		/// </summary>
		/// <param name="newEntry">
		/// The new DictionaryEntry to add. This DictionaryEntry must not be null.
		/// </param>
		public static void AddEntry( DictionaryEntry newEntry )
		{
			// The check runs before the mutex is taken, so a null argument throws without ever
			// waiting on the mutex.
			if ( newEntry == null )
			{
				throw ( new BaseArgumentNullException( NS.L( 19364 ) ) );
			}
			try
			{
				// A timeout of -1 waits without limit; the true argument exits the synchronization
				// context before the wait.
				if ( !dictionaryMutex.WaitOne( -1, false ) )
				{
					return;
				}
				DictionaryEntryList entryList;
				// When the map is empty, no lookup is needed and the entry starts a new list of
				// its own.
				if ( dictionaryGuidEntryListMap.Count == 0 )
				{
					entryList = new DictionaryEntryList();
					entryList.Add( newEntry );
					dictionaryGuidEntryListMap.Add( newEntry.EntryGuid, entryList );
					return;
				}
				// The same Guid is already present, so the new entry is merged into its list: a
				// matching locale has its value replaced, otherwise the entry is appended. There
				// is never more than one entry per Guid and locale pair.
				if ( dictionaryGuidEntryListMap.TryGetValue( newEntry.EntryGuid, out entryList ) )
				{
					// A key can map to a null list only if a null was stored directly through the
					// map.
					if ( entryList == null )
					{
						entryList = new DictionaryEntryList();
						entryList.Add( newEntry );
						dictionaryGuidEntryListMap.Add( newEntry.EntryGuid, entryList );
						return;
					}
					DictionaryEntry dictionaryEntry = null;
					foreach ( DictionaryEntry entry in entryList )
					{
						if ( entry != null )
						{
							// Every entry in a list shares the list's Guid, so this comparison
							// only matters if an entry's Guid was changed after it was added.
							if ( entry.EntryGuid.CompareTo( newEntry.EntryGuid ) == 0 )
							{
								if ( entry.EntryCultureLCID == newEntry.EntryCultureLCID )
								{
									dictionaryEntry = entry;
									break;
								}
							}
						}
					}
					if ( dictionaryEntry != null )
					{
						// The stored entry object is kept and only its value is overwritten, so
						// references that callers already hold see the new text.
						dictionaryEntry.EntryValue = newEntry.EntryValue;
						return;
					}
                    entryList.Add( newEntry );
				}
				else
				{
					// This Guid is not yet present, so a new single-entry list is created for it.
					entryList = new DictionaryEntryList();
					entryList.Add( newEntry );
					dictionaryGuidEntryListMap.Add( newEntry.EntryGuid, entryList );
				}
			}
			finally
			{
				// This runs on every exit path, including the early returns inside the try block.
				dictionaryMutex.ReleaseMutex();
			}
		}

		/// <summary>
		/// Create a new dictionary entry with the given values and add it to the dictionary.
		/// Be careful using this function on non-app threads.
		/// </summary>
		/// <param name="entryGuid">
		/// The new Guid of the dictionary entry.
		/// </param>
		/// <param name="entryValue">
		/// The new string value of the dictionary entry.
		/// </param>
		/// <param name="entryCultureLCID">
		/// The new locale of the dictionary entry.
		/// </param>
		public static void AddEntry( Guid entryGuid , string entryValue , int entryCultureLCID )
		{
			AddEntry( new DictionaryEntry( entryGuid , entryValue , entryCultureLCID ) );
		}

		/// <summary>
		/// Create a new dictionary entry with the given values and add it to the dictionary.
		/// Be careful using this function on non-app threads.
		/// </summary>
		/// <param name="entryGuid">
		/// The new Guid of the dictionary entry.
		/// </param>
		/// <param name="entryValue">
		/// The new string value of the dictionary entry.
		/// </param>
		public static void AddEntry( Guid entryGuid , string entryValue )
		{
			// The entry is stored under the process-wide current LCID, not under the thread's
			// current culture.
			AddEntry( new DictionaryEntry( entryGuid , entryValue , currentCultureLCID ) );
		}

		/// <summary>
		/// Checks a dictionary entry for null and throws an exception.
		/// Checks to see if the dictionary is empty.
		/// Otherwise, finds an Entry list with the given Guid.
		/// Loops through the entry list to find an entry with the same locale.
		/// Then sets the entry's value to the value of the given entry.
		/// Be careful using this function on non-app threads.
		/// </summary>
		/// <param name="newEntry">
		/// The new DictionaryEntry to replace a current entry with. This DictionaryEntry must not be null.
		/// </param>
		public static void ReplaceEntry( DictionaryEntry newEntry )
		{
			if ( newEntry == null )
			{
				throw ( new BaseArgumentNullException( NS.L( 19364 ) ) );
			}
			try
			{
				if ( !dictionaryMutex.WaitOne( -1 , false ) )
				{
					return;
				}
				// An empty map cannot contain the entry, so the lookup is skipped.
				if ( dictionaryGuidEntryListMap.Count == 0 )
				{
					return;
				}
				DictionaryEntryList entryList;
				if ( ( dictionaryGuidEntryListMap.TryGetValue( newEntry.EntryGuid , out entryList ) ) && ( entryList != null ) )
				{
					DictionaryEntry dictionaryEntry = null;
					foreach ( DictionaryEntry entry in entryList )
					{
						if ( entry != null )
						{
							if ( entry.EntryGuid.CompareTo( newEntry.EntryGuid ) == 0 )
							{
								if ( entry.EntryCultureLCID == newEntry.EntryCultureLCID )
								{
									dictionaryEntry = entry;
									break;
								}
							}
						}
					}
					if ( dictionaryEntry != null )
					{
						// Only the value changes; the entry's Guid and LCID remain the keys it was
						// found by.
						dictionaryEntry.EntryValue = newEntry.EntryValue;
					}
				}
			}
			finally
			{
				dictionaryMutex.ReleaseMutex();
			}
		}

		/// <summary>
		/// Replace a dictionary entry with the given values in the dictionary.
		/// Be careful using this function on non-app threads.
		/// </summary>
		/// <param name="entryGuid">
		/// The Guid of the dictionary entry.
		/// </param>
		/// <param name="entryValue">
		/// The new string value of the dictionary entry.
		/// </param>
		/// <param name="entryCultureLCID">
		/// The locale of the dictionary entry.
		/// </param>
		public static void ReplaceEntry( Guid entryGuid , string entryValue , int entryCultureLCID )
		{
			ReplaceEntry( new DictionaryEntry( entryGuid , entryValue , entryCultureLCID ) );
		}

		/// <summary>
		/// Replace a dictionary entry with the given values in the dictionary.
		/// Be careful using this function on non-app threads.
		/// </summary>
		/// <param name="entryGuid">
		/// The Guid of the dictionary entry.
		/// </param>
		/// <param name="entryValue">
		/// The new string value of the dictionary entry.
		/// </param>
		public static void ReplaceEntry( Guid entryGuid , string entryValue )
		{
			ReplaceEntry( new DictionaryEntry( entryGuid , entryValue , currentCultureLCID ) );
		}

		/// <summary>
		/// Checks the dictionary entry for null and throws an exception.
		/// Otherwise, finds an Entry list with the given Guid.
		/// Loops through the entry list to find an entry with the same locale,
		/// then removes the dictionary entry from the list if found.
		/// If no entries remain in the list, then removes it.
		/// Be careful using this function on non-app threads.
		/// </summary>
		/// <param name="removeEntry">
		/// The new DictionaryEntry to remove. This DictionaryEntry must not be null.
		/// </param>
		public static void RemoveEntry( DictionaryEntry removeEntry )
		{
			if ( removeEntry == null )
			{
				throw ( new BaseArgumentNullException( NS.L( 19381 ) ) );
			}
			try
			{
				if ( !dictionaryMutex.WaitOne( -1 , false ) )
				{
					return;
				}
				DictionaryEntryList entryList;
				if ( ( dictionaryGuidEntryListMap.TryGetValue( removeEntry.EntryGuid , out entryList ) ) && ( entryList != null ) )
				{
					DictionaryEntry dictionaryEntry = null;
					foreach ( DictionaryEntry entry in entryList )
					{
						if ( entry != null )
						{
							if ( entry.EntryGuid.CompareTo( removeEntry.EntryGuid ) == 0 )
							{
								if ( entry.EntryCultureLCID == removeEntry.EntryCultureLCID )
								{
									dictionaryEntry = entry;
									break;
								}
							}
						}
					}
					if ( dictionaryEntry != null )
					{
						bool success = entryList.Remove( dictionaryEntry );
						// Removing a list once it is empty keeps every key in the map pointing at
						// at least one entry, so that the per-locale and per-Guid queries see no
						// empty lists.
						if ( entryList.Count == 0 )
						{
							success = dictionaryGuidEntryListMap.Remove( dictionaryEntry.EntryGuid );
						}
					}
				}
			}
			finally
			{
				dictionaryMutex.ReleaseMutex();
			}
		}

		/// <summary>
		/// Remove a dictionary entry with the given values from the dictionary.
		/// Be careful using this function on non-app threads.
		/// </summary>
		/// <param name="entryGuid">
		/// The new Guid of the dictionary entry.
		/// </param>
		/// <param name="entryCultureLCID">
		/// The new locale of the dictionary entry.
		/// </param>
		public static void RemoveEntry( Guid entryGuid , int entryCultureLCID )
		{
			// The empty value is only there to build a key; matching never looks at the value.
			RemoveEntry( new DictionaryEntry( entryGuid , "" , entryCultureLCID ) );
		}

		/// <summary>
		/// Remove a dictionary entry with the given values from the dictionary.
		/// Be careful using this function on non-app threads.
		/// </summary>
		/// <param name="entryGuid">
		/// The new Guid of the dictionary entry.
		/// </param>
		public static void RemoveEntry( Guid entryGuid )
		{
			RemoveEntry( new DictionaryEntry( entryGuid , "" , currentCultureLCID ) );
		}

		/// <summary>
		/// Removes all dictionary entries with the given Guid from the dictionary.
		/// Be careful using this function on non-app threads.
		/// </summary>
		/// <param name="entryGuid">
		/// The Guid of the dictionary entries to remove.
		/// </param>
		public static void RemoveEntries( Guid entryGuid )
		{
			// remove all occurrences of entryGuid
			try
			{
				if ( !dictionaryMutex.WaitOne( -1 , false ) )
				{
					return;
				}
				// This removes every locale for the Guid at once; an absent Guid is not an error.
				bool success = dictionaryGuidEntryListMap.Remove( entryGuid );
			}
			finally
			{
				dictionaryMutex.ReleaseMutex();
			}
		}

		/// <summary>
		/// Removes all dictionary entries with the given locale from the dictionary.
		/// Be careful using this function on non-app threads.
		/// </summary>
		/// <param name="entryCultureLCID">
		/// The locale of the dictionary entries to remove.
		/// </param>
		public static void RemoveEntries( int entryCultureLCID )
		{
			// remove all occurrences of entryCultureLCID
			try
			{
				if ( !dictionaryMutex.WaitOne( -1 , false ) )
				{
					return;
				}
				// The keys are copied into a separate list first, because removing from a
				// SortedDictionary while enumerating its live key collection throws.
				SortedDictionary<Guid , DictionaryEntryList>.KeyCollection keys = dictionaryGuidEntryListMap.Keys;
				if ( keys == null )
				{
					return;
				}
				List<Guid> removeKeys = new List<Guid>();
				foreach ( Guid key in keys )
				{
					removeKeys.Add( key );
				}
				// The loops run backwards so that RemoveAt does not shift the indexes of the items
				// still to be visited.
				for ( int i = removeKeys.Count - 1 ; i >= 0 ; i-- )
				{
					Guid removeKey = removeKeys[ i ];
					DictionaryEntryList entryList;
					if ( ( dictionaryGuidEntryListMap.TryGetValue( removeKey , out entryList ) ) && ( entryList != null ) )
					{
						for ( int j = entryList.Count - 1 ; j >= 0 ; j-- )
						{
							// This assumes the lists contain no null entries; AddEntry only ever
							// inserts non-null entries.
							if ( entryList[ j ].EntryCultureLCID == entryCultureLCID )
							{
								entryList.RemoveAt( j );
							}
						}
						// A Guid whose last locale has just been removed is dropped from the map,
						// in the same way as in RemoveEntry.
						if ( entryList.Count == 0 )
						{
							bool success = dictionaryGuidEntryListMap.Remove( removeKey );
						}
					}
				}
			}
			finally
			{
				dictionaryMutex.ReleaseMutex();
			}
		}

		/// <summary>
		/// Gets a dictionary entry with the given values from the dictionary.
		/// Be careful using this function on non-app threads.
		/// </summary>
		/// <param name="entryGuid">
		/// The Guid of the dictionary entry.
		/// </param>
		/// <param name="entryCultureLCID">
		/// The locale of the dictionary entry.
		/// </param>
		/// <returns>
		/// A string containing the entry value or an empty string if not found.
		/// </returns>
		public static string GetEntry( Guid entryGuid , int entryCultureLCID )
		{
			try
			{
				if ( !dictionaryMutex.WaitOne( -1 , false ) )
				{
					return null;
				}
				DictionaryEntryList entryList;
				if ( ( dictionaryGuidEntryListMap.TryGetValue( entryGuid , out entryList ) ) && ( entryList != null ) )
				{
					DictionaryEntry dictionaryEntry = null;
					foreach ( DictionaryEntry entry in entryList )
					{
						if ( entry != null )
						{
							if ( entry.EntryGuid.CompareTo( entryGuid ) == 0 )
							{
								if ( entry.EntryCultureLCID == entryCultureLCID )
								{
									dictionaryEntry = entry;
									break;
								}
							}
						}
					}
					if ( dictionaryEntry != null )
					{
						return ( dictionaryEntry.EntryValue );
					}
					// The second pass runs only when the exact locale is missing. 127 is the LCID
					// of the invariant culture, which serves as the neutral fallback; for example,
					// a request for 1031 with only 127 stored returns the 127 text.
					foreach ( DictionaryEntry entry in entryList )
					{
						if ( entry != null )
						{
							if ( ( entry.EntryGuid.CompareTo( entryGuid ) == 0 ) && ( entry.EntryCultureLCID == 127 ) )
							{
								return ( entry.EntryValue );
							}
						}
					}
				}
				// Callers cannot tell a missing entry apart from an entry whose value is empty.
				return ( "" );
			}
			finally
			{
				dictionaryMutex.ReleaseMutex();
			}
		}

		/// <summary>
		/// Gets a dictionary entry with the given values from the dictionary.
		/// Be careful using this function on non-app threads.
		/// </summary>
		/// <param name="entryGuid">
		/// The Guid of the dictionary entry.
		/// </param>
		/// <returns>
		/// A string containing the entry value or an empty string if not found.
		/// </returns>
		public static string GetEntry( Guid entryGuid )
		{
			return ( GetEntry( entryGuid , currentCultureLCID ) );
		}

		/// <summary>
		/// Add a new dictionary entry with the given values to the dictionary.
		/// Be careful using this function on non-app threads.
		/// </summary>
		/// <param name="entryGuid">
		/// The Guid of the dictionary entry.
		/// </param>
		/// <param name="entryValue">
		/// The new string value of the dictionary entry.
		/// </param>
		/// <param name="entryCultureLCID">
		/// The locale of the dictionary entry.
		/// </param>
		public static void SetEntry( Guid entryGuid , string entryValue , int entryCultureLCID )
		{
			AddEntry( entryGuid , entryValue , entryCultureLCID );
		}

		/// <summary>
		/// Add a new dictionary entry with the given values to the dictionary.
		/// Be careful using this function on non-app threads.
		/// </summary>
		/// <param name="entryGuid">
		/// The Guid of the dictionary entry.
		/// </param>
		/// <param name="entryValue">
		/// The new string value of the dictionary entry.
		/// </param>
		public static void SetEntry( Guid entryGuid , string entryValue )
		{
			AddEntry( entryGuid , entryValue , currentCultureLCID );
		}

		/// <summary>
		/// Gets a list of all dictionary entries with the given Guid from the dictionary.
		/// Be careful using this function on non-app threads.
		/// </summary>
		/// <param name="entryGuid">
		/// The Guid of the dictionary entries to retrieve.
		/// </param>
		/// <returns>
		/// A list containing all of the found entries.
		/// </returns>
		public static DictionaryEntryList GetEntries( Guid entryGuid )
		{
			try
			{
				if ( !dictionaryMutex.WaitOne( -1 , false ) )
				{
					return null;
				}
				DictionaryEntryList entryList;
				// The list stored in the map is returned itself, not a copy, so any change the
				// caller makes alters the shared dictionary outside the mutex.
				if ( dictionaryGuidEntryListMap.TryGetValue( entryGuid , out entryList ) )
				{
					if ( entryList == null )
					{
						// An empty new list is returned rather than null when the Guid is absent,
						// so callers can enumerate the result directly.
						return ( new DictionaryEntryList() );
					}
					return ( entryList );
				}
				return ( new DictionaryEntryList() );
			}
			finally
			{
				dictionaryMutex.ReleaseMutex();
			}
		}

		/// <summary>
		/// Gets a list of all dictionary entries with the given locale from the dictionary.
		/// Be careful using this function on non-app threads.
		/// </summary>
		/// <param name="entryCultureLCID">
		/// The locale of the dictionary entries to retrieve.
		/// </param>
		/// <returns>
		/// A list containing all of the found entries.
		/// </returns>
		public static DictionaryEntryList GetEntries( int entryCultureLCID )
		{
			try
			{
				if ( !dictionaryMutex.WaitOne( -1 , false ) )
				{
					return null;
				}
				// The result is a new list, but it holds the same entry objects that the map
				// holds.
				DictionaryEntryList entryList = new DictionaryEntryList();
				SortedDictionary<Guid , DictionaryEntryList>.ValueCollection values = dictionaryGuidEntryListMap.Values;
				if ( values == null )
				{
					return ( entryList );
				}
				// The map is sorted by Guid, so the result lists the entries in Guid order.
				foreach ( DictionaryEntryList someEntryList in values )
				{
					if ( someEntryList != null )
					{
						foreach ( DictionaryEntry dictionaryEntry in someEntryList )
						{
							if ( dictionaryEntry.EntryCultureLCID == entryCultureLCID )
							{
								entryList.Add( dictionaryEntry );
							}
						}
					}
				}
				return ( entryList );
			}
			finally
			{
				dictionaryMutex.ReleaseMutex();
			}
		}

		/// <summary>
		/// Splits the source list into several lists, one locale per list.
		/// </summary>
		/// <param name="sourceList">
		/// The list to split.
		/// </param>
		/// <returns>
		/// The array with a list per different culture.
		/// </returns>
		public static DictionaryEntryList[] SplitListByLocale( DictionaryEntryList sourceList )
		{
			if ( sourceList == null )
			{
				throw ( new BaseArgumentNullException( NS.L( 19404 ) ) );
			}
			try
			{
				if ( !dictionaryMutex.WaitOne( -1 , false ) )
				{
					return null;
				}
				// An empty source returns null rather than an empty array.
				if ( sourceList.Count == 0 )
				{
					return null;
				}
				// There can be at most as many distinct LCIDs as there are entries, so an array of
				// Count slots can never overflow.
				int[] lcidArray = new int[ sourceList.Count ];
				int lcidCount = 0;
				foreach ( DictionaryEntry entry in sourceList )
				{
					if ( entry != null )
					{
						bool found = false;
						// A linear scan is used because the number of distinct locales is small.
						// The slots keep the order in which each LCID first appears.
						for ( int i = 0 ; i < lcidCount ; i++ )
						{
							if ( lcidArray[ i ] == entry.EntryCultureLCID )
							{
								found = true;
								break;
							}
						}
						if ( !found )
						{
							lcidArray[ lcidCount ] = entry.EntryCultureLCID;
							lcidCount++;
						}
					}
				}
				// Each slot of the result lines up with lcidArray: slot i holds every entry whose
				// LCID is lcidArray[i].
				DictionaryEntryList[] splitListArray = new DictionaryEntryList[ lcidCount ];
				foreach ( DictionaryEntry entry in sourceList )
				{
					if ( entry != null )
					{
						for ( int i = 0 ; i < lcidCount ; i++ )
						{
							if ( lcidArray[ i ] == entry.EntryCultureLCID )
							{
								if ( splitListArray[ i ] == null )
								{
									splitListArray[ i ] = new DictionaryEntryList();
								}
								splitListArray[ i ].Add( entry );
								// Each LCID appears only once in lcidArray, so the scan can stop
								// at the first match.
								break;
							}
						}
					}
				}
				return ( splitListArray );
			}
			finally
			{
				dictionaryMutex.ReleaseMutex();
			}
		}
	}

	/// <summary>
	/// Class used to store entries in the global dictionary.
	/// </summary>
	[ Serializable ]
	public sealed class DictionaryEntry : IComparable , IComparer
	{
		/// <summary>
		/// The globally unique 128 bit identifier (GUID) of this entry.
		/// </summary>
		private Guid entryGuid = Guid.NewGuid();

		/// <summary>
		/// The string value stored in this entry.
		/// </summary>
		private string entryValue = "";

		/// <summary>
		/// The numerical identifier of the culture of this entry.
		/// </summary>
		private int entryCultureLCID = CultureInfo.CurrentCulture.LCID;

		/// <summary>
		/// Default constructor
		/// </summary>
		public DictionaryEntry()
		{
		}

		/// <summary>
		/// Checks source entry for null, then copy constructor
		/// </summary>
		/// <param name="sourceEntry">
		/// The source for the copy.
		/// </param>
		public DictionaryEntry( DictionaryEntry sourceEntry )
		{
			if ( sourceEntry == null )
			{
				throw ( new BaseArgumentNullException( NS.L( 19587 ) ) );
			}
			entryGuid = sourceEntry.entryGuid;
			entryValue = sourceEntry.entryValue;
			entryCultureLCID = sourceEntry.entryCultureLCID;
		}

		/// <summary>
		/// Values constructor
		/// </summary>
		/// <param name="newEntryGuid">
		/// The new entry Guid.
		/// </param>
		/// <param name="newEntryValue">
		/// The new entry string value.
		/// </param>
		/// <param name="newEntryCultureLCID">
		/// The new entry culture identifier.
		/// </param>
		public DictionaryEntry( Guid newEntryGuid , string newEntryValue , int newEntryCultureLCID )
		{
			// No null check is made on the value here, unlike the EntryValue setter, so this
			// constructor can store a null value.
			entryGuid = newEntryGuid;
			entryValue = newEntryValue;
			entryCultureLCID = newEntryCultureLCID;
		}

		/// <summary>
		/// Gets or sets the globally unique 128 bit identifier (GUID) of this entry.
		/// </summary>
		public Guid EntryGuid
		{
			get
			{
				return ( entryGuid );
			}
			set
			{
				entryGuid = value;
			}
		}

		/// <summary>
		/// Gets or sets the string value of this entry.
		/// Never assigns a null as value. Throws an exception if null.
		/// </summary>
		public string EntryValue
		{
			get
			{
				return ( entryValue );
			}
			set
			{
				// This keeps values non-null once they are set through the property, so lookups
				// can return the value without checking it.
				if ( value == null )
				{
					throw ( new BaseArgumentNullException( NS.L( 19452 ) ) );
				}
				entryValue = value;
			}
		}

		/// <summary>
		/// Gets or sets the numerical identifier of the culture of this entry.
		/// </summary>
		public int EntryCultureLCID
		{
			get
			{
				return ( entryCultureLCID );
			}
			set
			{
				entryCultureLCID = value;
			}
		}

		/// <summary>
		/// Compares the object with this instance and returns a result indicating the culture order.
		/// </summary>
		/// <param name="obj">
		/// DictionaryEntry A DictionaryEntry object to compare to this object. Cannot be null.
		/// </param>
		/// <returns>
		/// -1, 0, or 1 if this object LCID precedes, is the same as, or follows the obj LCID.
		/// </returns>
		public int CompareTo( object obj )
		{
			if ( obj == null )
			{
				throw ( new BaseArgumentNullException( NS.L( 19463 ) ) );
			}
			if ( !( obj is DictionaryEntry ) )
			{
				throw ( new BaseArgumentException( NS.L( 19470 ) ) );
			}
			DictionaryEntry dictionaryEntry = ( DictionaryEntry )obj;
			// Entries sort first by Guid and then by LCID, which matches the Guid and locale pair
			// that the dictionary treats as a key.
			int result = entryGuid.CompareTo( dictionaryEntry.entryGuid );
			if ( result != 0 )
			{
				return ( result );
			}
			if ( entryCultureLCID < dictionaryEntry.entryCultureLCID )
			{
				return ( -1 );
			}
			if ( entryCultureLCID > dictionaryEntry.entryCultureLCID )
			{
				return ( 1 );
			}
			return ( 0 );
		}

		/// <summary>
		/// Compares two objects and returns a result indicating the culture order.
		/// </summary>
		/// <param name="x">
		/// The first DictionaryEntry object to compare to the second object. Cannot be null.
		/// </param>
		/// <param name="y">
		/// The second DictionaryEntry object to compare to the first object. Cannot be null.
		/// </param>
		/// <returns>
		/// -1, 0, or 1 if x LCID precedes, is the same as, or follows the y LCID.
		/// </returns>
		public int Compare( object x , object y )
		{
			if ( x == null )
			{
				throw ( new BaseArgumentNullException( NS.L( 19529 ) ) );
			}
			if ( !( x is DictionaryEntry ) )
			{
				throw ( new BaseArgumentException( NS.L( 19532 ) ) );
			}
			// The argument y is checked inside CompareTo, so a null or wrong-typed y throws from
			// there.
			return ( ( x as DictionaryEntry ).CompareTo( y ) );
		}
	}

	/// <summary>
	/// Class used to store a list of dictionary entries.
	/// </summary>
	public class DictionaryEntryList : List<DictionaryEntry>
	{
		/// <summary>
		/// Default constructor
		/// </summary>
		public DictionaryEntryList()
		{
		}
	}

	/// <summary>
	/// Class used to store a list of lists of dictionary entries indexed by Guid.
	/// </summary>
	public class DictionaryGuidEntryListMap : SortedDictionary<Guid , DictionaryEntryList>
	{
		/// <summary>
		/// Default constructor
		/// </summary>
		public DictionaryGuidEntryListMap()
		{
		}
	}
}
