/*
 * Holds a style library in memory: an ordered list of style sets with a matching name table, a
 * name-keyed resource table, a map from component names to the style set that targets them, and a
 * default style set name. The stream constructors pass an XML document rooted at styleLibrary to
 * Import, which adds style sets and resources and then rejects or repairs empty or duplicate
 * names, circular BasedOn chains and an unknown default. Save writes the same structure back out.
 * Renaming or removing style sets and resources is pushed to the other style sets so their BasedOn
 * links, resource references and the default stay consistent. StoreValue lets equal values share
 * one cached instance.
 */
using System;
using System.Collections;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;

using Infragistics.Win.AppStyling;
using Infragistics.Win;
using Infragistics.Win.AppStyling.Runtime;
using Infragistics.Shared;

namespace Infragistics.Win.AppStyling
{
	/// <summary>
	/// Storage mechanism for collections of StyleSetInfos, ResourceInfos and TargetComponents.
	/// </summary>
	internal class StyleLibraryInfo : IDisposable
	{
		#region Constructors

		/// <summary>
		/// Creates a StyleLibraryInfo instance.
		/// </summary>
		internal StyleLibraryInfo()
		{
			// Only the value cache is created up front, because StoreValue uses it without a null
			// check. The other tables are created lazily by their properties.
			objectValueTable = new StyleUtilities.StyleHashtable(10, 0.8f);
		}

		/// <summary>
		/// Creates a StyleLibraryInfo from the specified stream.
		/// </summary>
		internal StyleLibraryInfo(Stream stream, StyleLoadOption loadOption) : this(stream, loadOption, StyleLibraryCategories.All)
		{}

		/// <summary>
		/// ImportResources uses this constructor with only the Resources category to read a
		/// resource file into a temporary library.
		/// </summary>
		private StyleLibraryInfo(Stream stream, StyleLoadOption loadOption, StyleLibraryCategories categories) 
			: this()
		{
			// Disposing the BufferedStream also closes the caller's stream once loading ends.
			using (BufferedStream bStream = new BufferedStream(stream))
			{
				XmlTextReader reader = new XmlTextReader(bStream);
				// With no resolver, external DTDs and entities referenced by the document are not
				// fetched.
				reader.XmlResolver = null;
				this.Import(reader, loadOption, categories);
			}
		}

		#endregion //Constructors

		#region Properties

		/// <summary>
		/// The list order is the index order used by GetStyleSet(int) and RemoveStyleSet, and the
		/// order in which Save writes style sets.
		/// </summary>
		private ArrayList StyleSets
		{
			get
			{
				if (this.styleSets == null) 
					this.styleSets = new ArrayList(3);
				return this.styleSets;
			}
		}

		/// <summary>
		/// Maps names to StyleSetInfo and must stay in step with StyleSets. AddStyleSet, Import,
		/// Clone, RemoveStyleSet and ValidateNameChange update both.
		/// </summary>
		private Hashtable StyleSetsTable
		{
			get 
			{
				if (this.styleSetsTable == null)
					this.styleSetsTable = StyleUtilities.CreateHashtable();
				return this.styleSetsTable;
			}
		}

		/// <summary>
		/// Resources have no ordered list, so GetResourceNames and Save sort the keys themselves.
		/// </summary>
		private Hashtable Resources
		{
			get 
			{
				if (resourceTable == null) this.resourceTable = StyleUtilities.CreateHashtable();
				return this.resourceTable;
			}
		}

		private Hashtable StyleSetTargetComponents
		{
			get 
			{
				if (this.styleSetTargetCompTable == null) this.styleSetTargetCompTable = StyleUtilities.CreateHashtable();
				return this.styleSetTargetCompTable;
			}
		}

		/// <summary>
		/// An empty string is stored as null. Any other non-null value must name an existing style
		/// set, or the setter throws before the field changes.
		/// </summary>
		internal string DefaultStyleSet
		{
			get { return this.defaultStyleSet; }
			set
			{
				if (value != null)
				{
					if (value.Length == 0) value = null;
					else if (!HasStyleSet(value))
					{
						throw new InvalidOperationException(SR.GetString("InvalidDefaultStyleSet", value));
					}
				}

				this.defaultStyleSet = value;
			}
		}

		internal int StyleSetCount { get { return this.StyleSets.Count; } }

		internal int ResourceCount { get { return this.Resources.Count; } }

		#endregion //Properties
	
		#region Methods

		/// <summary>
		/// The duplicate check runs first. Because HasStyleSet returns false for null, a null or
		/// empty name then reaches the second check and gets InvalidOperationException. The new set
		/// is added to both the list and the table.
		/// </summary>
		internal StyleSetInfo AddStyleSet(string name)
		{
			if (this.HasStyleSet(name)) throw new ArgumentException();

			if (name == null || name.Length == 0) throw new InvalidOperationException(SR.GetString("EmptyStyleSetNameNotAllowed"));

			StyleSetInfo styleSet = new StyleSetInfo(this, name);
			this.StyleSets.Add(styleSet);
			this.StyleSetsTable[name] = styleSet;
			return styleSet;
		}

		/// <summary>
		/// ValidateResourceName has already rejected empty and duplicate names, so the Add that
		/// follows cannot hit an existing key.
		/// </summary>
		internal ResourceInfo AddResource(string name)
		{
			this.ValidateResourceName(name);

			ResourceInfo resource = new ResourceInfo(this);
			this.Resources.Add(name, resource);
			return resource;
		}

		/// <summary>
		/// A component maps to at most one style set. An existing mapping to a different set is
		/// rejected before the table changes.
		/// </summary>
		internal void AddTargetComponent(string styleSet, string component)
		{
			if (this.StyleSetTargetComponents[component] != null && (string)this.StyleSetTargetComponents[component] != styleSet)
				throw new InvalidOperationException(SR.GetString("ComponentTargetedByAnotherStyleSet", component, styleSet));

			this.StyleSetTargetComponents.Add(component, styleSet);
		}

		/// <summary>
		/// Looks for clipboard data in the custom "AppStyling Resource" format. Any clipboard
		/// failure, for example a locked clipboard, returns false instead of throwing.
		/// </summary>
		internal bool CanPasteResource()
		{
			try
			{
				IDataObject data = Clipboard.GetDataObject();
				DataFormats.Format resourceFormat = DataFormats.GetFormat("AppStyling Resource");
				return data != null && data.GetDataPresent(resourceFormat.Name);
			}
			catch (Exception)
			{
				return false;
			}
		}

		/// <summary>
		/// Walks the BasedOn chain from the proposed base. Example: B is based on C and C on
		/// nothing; setting C.BasedOn to B walks B, then C, which equals styleSet, so the result is
		/// false. The walk stops at a null or unknown name.
		/// </summary>
		internal bool CanUseBasedOn(StyleSetInfo styleSet, string newBasedOn)
		{
			StyleSetInfo s;
			for (string cur = newBasedOn; TryGetStyleSet(cur, out s); cur = s.BasedOn)
			{
				if (s == styleSet)
					return false;
			}
			return true;
		}

		internal void ClearCachedObjects()
		{
			if (this.objectValueTable != null)
				this.objectValueTable.Clear();
		}

		internal void ClearResources()
		{
			// The null check avoids creating the table only to clear it.
			if (this.resourceTable != null)
				this.Resources.Clear();

			// all styles referencing resources need to have their cache cleared
			for (int i = 0, count = this.StyleSetCount; i < count; i++)
				GetStyleSet(i).OnResourceRemoved(null);
		}

		/// <summary>
		/// Clones each style set and resource with the new library as owner, keeping the list order
		/// and the keys. The component map holds only strings, so a shallow Hashtable.Clone is
		/// enough.
		/// </summary>
		internal StyleLibraryInfo Clone()
		{
			StyleLibraryInfo styleLibrary = new StyleLibraryInfo();
			if (this.styleSets != null)
			{
				for (int i = 0, count = this.styleSets.Count; i < count; i++)
				{
					StyleSetInfo styleSet = ((StyleSetInfo)this.styleSets[i]);
					StyleSetInfo copy = styleSet.Clone(styleLibrary);
					styleLibrary.StyleSets.Add(copy);
					styleLibrary.StyleSetsTable.Add(copy.Name, copy);
				}
			}

			if (this.resourceTable != null)
			{
				IDictionaryEnumerator e = this.GetResourceEnumerator();
				while (e.MoveNext())
				{
					string key = (string)e.Key;
					ResourceInfo res = (ResourceInfo)e.Value;
					styleLibrary.Resources.Add(key, res.Clone(styleLibrary));
				}
			}
			
			if (this.styleSetTargetCompTable != null)
				styleLibrary.styleSetTargetCompTable = (Hashtable)this.styleSetTargetCompTable.Clone();

			return styleLibrary;
		}

		/// <summary>
		/// Copies a resource within this library. GetClipboardName gives the copy a new name,
		/// because the original name is already taken.
		/// </summary>
		internal string CopyResource(string resourceName)
		{
			return CopyResource(this, this, resourceName);
		}

		/// <summary>
		/// Creates a ResourceInfo owned by destLibrary, copies every render and cursor appearance
		/// property from the source when the source exists, and adds the result under a name that
		/// is unique in the destination. Returns that name.
		/// </summary>
		internal static string CopyResource(StyleLibraryInfo srcLibrary, StyleLibraryInfo destLibrary, string resourceName)
		{
			ResourceInfo srcResource = srcLibrary.GetResource(resourceName);
			if (resourceName == null) throw new InvalidOperationException(SR.GetString("ResourceDoesNotExist", resourceName));

			ResourceInfo destResource = new ResourceInfo(destLibrary);
			if (srcResource != null)
				destResource.InitializeFrom(srcResource, AppearancePropFlags.AllRenderAndCursor);

			string destResName = GetClipboardName(resourceName, destLibrary.Resources);
			destLibrary.Resources.Add(destResName, destResource);
			return destResName;
		}

		/// <summary>
		/// Returns name unchanged when it is free. Otherwise it tries the DuplicateNameTemplate
		/// form, then DuplicateNameTemplateMultiple with counters 2, 3, and so on until it finds a
		/// key not in nameTable. Example: if the plain name, the first template and counter 2 are
		/// all taken, the counter 3 form is returned.
		/// </summary>
		internal static string GetClipboardName(string name, Hashtable nameTable)
		{
			string clipName;
			if (nameTable.Contains(name))
			{
				// come up with a unique copy name
				clipName = SR.GetString("DuplicateNameTemplate", name);
				if (nameTable.Contains(clipName))
				{
					int i = 2;
					do			
					{
						clipName = SR.GetString("DuplicateNameTemplateMultiple", i++, name);
					} while (nameTable.Contains(clipName));
				}
			}
			else
			{
				clipName = name;
			}

			return clipName;
		}

		/// <summary>
		/// Each lookup calls EnsureParsed with the key before returning the resource. An unknown
		/// name returns null.
		/// </summary>
		internal ResourceInfo GetResource(string name)
		{
			ResourceInfo resource = (ResourceInfo)this.Resources[name];
			if (resource != null)
				resource.EnsureParsed(name);
			return resource;
		}

		/// <summary>
		/// ArrayList.Sort uses the default comparer, so names come back in culture-sensitive string
		/// order.
		/// </summary>
		internal string[] GetResourceNames()
		{
			ICollection keys = this.Resources.Keys;
			ArrayList sortedKeys = new ArrayList(keys);
			sortedKeys.Sort();
			return (string[])sortedKeys.ToArray(typeof(string));
		}

		internal IDictionaryEnumerator GetResourceEnumerator()
		{
			return this.Resources.GetEnumerator();
		}

		/// <summary>
		/// Reverse lookup by reference identity with a linear scan. Returns an empty string, not
		/// null, when the resource is not in this library.
		/// </summary>
		internal string GetResourceName(ResourceInfo resource)
		{
			IDictionaryEnumerator e = this.GetResourceEnumerator();
			while (e.MoveNext())
			{
				if ((object)e.Value == (object)resource)
					return e.Key as string;
			}

			return string.Empty;
		}

		/// <summary>
		/// The null guard matters because Hashtable throws on a null key. TryGetStyleSet depends on
		/// it so BasedOn walks end cleanly at a null name.
		/// </summary>
		internal StyleSetInfo GetStyleSet(string name)
		{
			return name != null ? (StyleSetInfo)this.StyleSetsTable[name] : null;
		}

		internal StyleSetInfo GetStyleSet(int index)
		{
			return (StyleSetInfo)this.StyleSets[index];
		}

		/// <summary>
		/// Returns the name of the style set that targets the component, or null when no style set
		/// does or the argument is null.
		/// </summary>
		internal string GetTargetStyleSet(string componentRoleName)
		{
			return componentRoleName == null
				? null
				: (string)this.StyleSetTargetComponents[componentRoleName];
		}

		/// <summary>
		/// Checking the field first keeps the lazy table from being created just to answer no.
		/// </summary>
		internal bool HasResource(string resourceName)
		{
			return this.resourceTable != null && this.Resources.Contains(resourceName);
		}

		internal bool HasStyleSet(string styleSetName)
		{
			return (styleSetName != null && StyleSetsTable.ContainsKey(styleSetName));
		}

		/// <summary>
		/// Loads the stream into a temporary resources-only library. Each resource is copied in
		/// under a name that is unique here. The returned names follow Hashtable enumeration order,
		/// not sorted order.
		/// </summary>
		internal string[] ImportResources(Stream stream, StyleLoadOption loadOption)
		{
			StyleLibraryInfo importLibrary = new StyleLibraryInfo(stream, loadOption, StyleLibraryCategories.Resources);
			string[] resourceNames = new string[importLibrary.ResourceCount];

			int i = 0;
			foreach (DictionaryEntry e in importLibrary.Resources)
			{
				string destResource = CopyResource(importLibrary, this, (string)e.Key);
				resourceNames[i++] = destResource;
			}

			importLibrary.Dispose();
			return resourceNames;
		}

		/// <summary>
		/// name is set to null first, so it stays null whenever null is returned. Any exception
		/// while reading, parsing or adding the pasted resource is swallowed and also gives null.
		/// </summary>
		internal ResourceInfo PasteResource(out string name)
		{
			name = null;
			if (CanPasteResource())
			{
				try
				{
					IDataObject data = Clipboard.GetDataObject();
					DataFormats.Format resourceFormat = DataFormats.GetFormat("AppStyling Resource");
					string resData = data.GetData(resourceFormat.Name) as string;

					if (resData != null && resData.Length > 0)
					{
						TextReader reader = new StringReader(resData);
						XmlTextReader xmlReader = new XmlTextReader(reader);
						xmlReader.XmlResolver = null;
						StyleParseInfo parseInfo = new StyleParseInfo(StyleLoadOption.Validate, this);
						// Skips the XML declaration, whitespace and other non-element nodes so
						// that Create starts on the resource element.
						while (xmlReader.Read())
						{
							if (xmlReader.NodeType == XmlNodeType.Element)
								break;
						}
						ResourceInfo res = ResourceInfo.Create(xmlReader, parseInfo);
						reader.Close();

						// As in Import, the name read from the element comes back through
						// parseInfo and is then made unique in this library.
						name = GetClipboardName(parseInfo.ResourceName, this.Resources);
						this.Resources.Add(name, res);
						return res;
					}
				}
				catch (Exception)
				{}
			}
			return null;
		}

		/// <summary>
		/// The new name is validated before the lookup, so a bad name leaves the library untouched.
		/// Renaming a resource to its own name fails as a duplicate, because HasResource finds the
		/// old key.
		/// </summary>
		internal void RenameResource(string oldName, string newName)
		{
			ValidateResourceName(newName);
			ResourceInfo resource = this.GetResource(oldName);
			if (resource == null) throw new ArgumentException();

			this.Resources.Remove(oldName);
			this.Resources.Add(newName, resource);

			// all styles referencing the old resource name need to be updated
			for (int i = 0, count = this.StyleSetCount; i < count; i++)
				GetStyleSet(i).OnResourceRenamed(oldName, newName);
		}

		/// <summary>
		/// Hashtable.Remove ignores a missing key, but every style set is still told about the
		/// removal.
		/// </summary>
		internal void RemoveResource(string name)
		{
			this.Resources.Remove(name);
			for (int i = 0, count = this.StyleSetCount; i < count; i++)
				GetStyleSet(i).OnResourceRemoved(name);
		}

		/// <summary>
		/// Removes the set at index from the list and the table. Sets based on it get BasedOn set
		/// to null. Its component targets and a matching default are cleared, so no reference is
		/// left to the removed name.
		/// </summary>
		internal void RemoveStyleSet(int index)
		{
			StyleSetInfo styleSet = this.GetStyleSet(index);

			this.styleSets.RemoveAt(index);
			this.styleSetsTable.Remove(styleSet.Name);

			for (int i = 0, count = this.styleSets.Count; i < count; i++)
			{
				StyleSetInfo s = (StyleSetInfo)this.styleSets[i];
				if (StyleUtilities.AreEqual(s.BasedOn, styleSet.Name))
					s.BasedOn = null;
			}

			// The components to unmap come from the removed style set itself, not from a scan of
			// the map.
			string[] targetComponents = styleSet.GetTargetComponents();
			if (targetComponents != null)
				for (int i = 0; i < targetComponents.Length; i++)
					this.StyleSetTargetComponents.Remove(targetComponents[i]);

			if (StyleUtilities.AreEqual(styleSet.Name, this.defaultStyleSet))
				this.defaultStyleSet = null;
		}

		internal void RemoveTargetComponent(string component)
		{
			if (this.styleSetTargetCompTable != null)
				if (this.styleSetTargetCompTable.ContainsKey(component))
					this.StyleSetTargetComponents.Remove(component);
		}

		/// <summary>
		/// Writes indented UTF-8 XML: a styleLibrary root with optional styleSets and resources
		/// elements. Each is written only when it has entries and options asks for that category.
		/// The writer is flushed, not closed, so the caller's stream stays open.
		/// </summary>
		internal void Save(Stream stream, bool saveEmptyElements, StyleLibraryCategories options)
		{
			XmlTextWriter writer = new XmlTextWriter(stream, UTF8Encoding.UTF8);
			writer.Formatting = Formatting.Indented;

			// open the root node
			writer.WriteStartDocument();
			writer.WriteStartElement("styleLibrary"); 

			StyleSaveInfo context = new StyleSaveInfo(writer, saveEmptyElements, options);

			// styleSets
			if (StyleSetCount > 0 && context.ShouldSave(StyleLibraryCategories.StyleSets))
			{
				writer.WriteStartElement("styleSets");
				if (this.DefaultStyleSet != null)
					writer.WriteAttributeString("defaultStyleSet", this.DefaultStyleSet);

				foreach(StyleSetInfo styleSet in this.styleSets)
					styleSet.Save(context, styleSet.Name);

				writer.WriteEndElement();
			}

			// resources
			if (ResourceCount > 0 && context.ShouldSave(StyleLibraryCategories.Resources))
			{
				writer.WriteStartElement("resources");

				// save resources in alphabetical order
				ICollection keys = this.Resources.Keys;
				// Sorting the keys gives the same resource order in every save, whatever the hash
				// order is.
				ArrayList sortedKeys = new ArrayList(keys);
				sortedKeys.Sort();
				foreach(string key in sortedKeys)
				{
					ResourceInfo res = (ResourceInfo)this.Resources[key];
					res.Save(context, key);
				}

				// close out resources
				writer.WriteEndElement();
			}

			// close out styleLibrary node
			writer.WriteEndElement();
			writer.WriteEndDocument();

			writer.Flush();
		}

		/// <summary>
		/// Returns the instance already cached under an equal key, or caches value and returns it.
		/// Example: two distinct but equal values passed in turn both return the first instance.
		/// Null passes through untouched.
		/// </summary>
		internal object StoreValue(object value)
		{
			if (value != null)
			{
				if (this.objectValueTable.ContainsKey(value))
					value = this.objectValueTable[value];
				else
					this.objectValueTable[value] = value;
			}

			return value;
		}

		/// <summary>
		/// Null and empty names both raise ArgumentNullException. An existing name raises
		/// InvalidOperationException.
		/// </summary>
		internal void ValidateResourceName(string newName)
		{
			if (newName == null || newName.Length == 0) throw new ArgumentNullException(SR.GetString("EmptyResourceNameNotAllowed"));
			if (this.HasResource(newName)) throw new InvalidOperationException(SR.GetString("DuplicateResourceName", newName));
		}

		/// <summary>
		/// Besides validating, this re-keys the table and updates BasedOn links and the default. It
		/// reads the old name from styleSet.Name, so it must run before that property changes.
		/// Renaming a set to its own name passes, because existing is the same set.
		/// </summary>
		internal void ValidateNameChange(StyleSetInfo styleSet, string newName)
		{
			// don't use Hashtable.ContainsKey because we can have a null value in the table
			if (newName == null || newName.Length == 0) throw new InvalidOperationException(SR.GetString("EmptyStyleSetNameNotAllowed"));

			string oldName = styleSet.Name;
			StyleSetInfo existing = this.StyleSetsTable[newName] as StyleSetInfo;
			if (existing != styleSet && existing != null)
				throw new InvalidOperationException(SR.GetString("DuplicateStyleSetName", newName));

			this.StyleSetsTable.Remove(oldName);
			this.StyleSetsTable.Add(newName, styleSet);
			for (int i = 0, count = this.styleSets.Count; i < count; i++)
			{
				StyleSetInfo s = (StyleSetInfo)this.styleSets[i];
				if (StyleUtilities.AreEqual(s.BasedOn, oldName))
					s.BasedOn = newName;
			}

			if (StyleUtilities.AreEqual(oldName, this.defaultStyleSet))
				this.defaultStyleSet = newName;
		}

		/// <summary>
		/// The message includes the set's name, its current BasedOn and the rejected value.
		/// </summary>
		internal void ValidateBasedOnChange(StyleSetInfo styleSet, string newBasedOn)
		{
			if (!CanUseBasedOn(styleSet, newBasedOn))
				throw new InvalidOperationException(SR.GetString("BasedOnChangeCausesCircularReference",
					styleSet.Name, styleSet.BasedOn, newBasedOn));
		}

		#endregion //Methods

		#region Private/Internal Methods

		/// <summary>
		/// Processes every element in document order, whatever its nesting, and dispatches on
		/// styleSet, resource and styleSets. Afterwards it checks for BasedOn cycles and the
		/// default. Depending on parseInfo.CanThrowExceptions, each problem either throws or is
		/// repaired by dropping the entry or clearing the link.
		/// </summary>
		private void Import(XmlReader reader, StyleLoadOption loadOption, StyleLibraryCategories categories)
		{
			if (reader == null)
				throw new ArgumentNullException("reader");

			// read input until we hit an element
			while (reader.Read() && reader.NodeType != XmlNodeType.Element) {}

			// After the loop above, the reader is on the first element, or at the end of the input
			// if there is none. Either way, a root that is not styleLibrary is rejected.
			if (reader.NodeType != XmlNodeType.Element || reader.LocalName != "styleLibrary")
				throw new InvalidOperationException(SR.GetString("InvalidStyleLibraryStream"));
			
			// parseInfo is built with loadOption as passed. The adjustment below only affects the
			// cache clearing at the end, so a load of style sets without resources keeps its
			// cached values.
			StyleParseInfo parseInfo = new StyleParseInfo(loadOption, this, categories);

			// No need to validate if we're putting everything in the style library
			if (loadOption != StyleLoadOption.ValidateAndStore &&
				(categories & StyleLibraryCategories.StyleSets) != 0 &&
				(categories & StyleLibraryCategories.Resources) == 0)
				loadOption = StyleLoadOption.ValidateAndStore;
			
			bool nodeRead = false;
			// StyleSetInfo.Create and ResourceInfo.Create leave the reader on the node after the
			// element they consumed. nodeRead makes the next pass use that node instead of calling
			// Read again, which would skip it.
			while (nodeRead || reader.Read())
			{
				nodeRead = false;

				if (reader.NodeType != XmlNodeType.Element)
					continue;

				if (reader.LocalName == "styleSet")
				{
					if ((categories & StyleLibraryCategories.StyleSets) != 0)
					{
						StyleSetInfo styleSet = StyleSetInfo.Create(reader, parseInfo);
						if (!HasStyleSet(styleSet.Name))
						{
							// A nameless style set is dropped when exceptions are suppressed.
							if (styleSet.Name == null || styleSet.Name.Length == 0)
							{           
                                // If we're not going to throw an exception, then discard this style set definition
                                if (parseInfo.CanThrowExceptions)
                                {
                                    throw new InvalidOperationException(SR.GetString("EmptyStyleSetNameNotAllowed"));
                                }
                            }                            
                            else
							{
								this.StyleSets.Add(styleSet);
								this.StyleSetsTable.Add(styleSet.Name, styleSet);
							}
						}
						else if (parseInfo.CanThrowExceptions)
						{
							throw new InvalidOperationException(SR.GetString("DuplicateStyleSetName", styleSet.Name));
						}

						nodeRead = true;	// we've already read the next node
					}
					else
					{
						// Skip moves past the whole element and its children, so unwanted
						// categories are never parsed.
						reader.Skip();
					}
				}
				else if (reader.LocalName == "resource")
				{
					if ((categories & StyleLibraryCategories.Resources) != 0)
					{
						ResourceInfo res = ResourceInfo.Create(reader, parseInfo);
						if (string.IsNullOrEmpty(parseInfo.ResourceName))
						{
							// If we cannot throw an exception, then discard this resource
							if (parseInfo.CanThrowExceptions)
								throw new InvalidOperationException(SR.GetString("EmptyResourceNameNotAllowed"));
						} 
					
						else if (!this.Resources.ContainsKey(parseInfo.ResourceName))
						{
							this.Resources.Add(parseInfo.ResourceName, res);
						}
						else if (parseInfo.CanThrowExceptions)
						{
							throw new InvalidOperationException( SR.GetString("DuplicateResourceName", parseInfo.ResourceName));
						}

						parseInfo.ResourceName = null;// Set back to null so the next iteration we will know correctly if we will use an API appropriate name

						nodeRead = true;	// we've already read the next node
					}
					else
					{
						reader.Skip();
					}
				}
				else if (reader.LocalName == "styleSets" && (categories & StyleLibraryCategories.StyleSets) != 0)
				{
					// there are no child nodes for styleSets; the only attrib is defaultStyleSet
					if (reader.HasAttributes && reader.MoveToAttribute("defaultStyleSet"))
					{
						// The field is assigned directly, bypassing the DefaultStyleSet setter, so
						// an unknown name is not caught here. It is checked after all style sets
						// have loaded.
						if (reader.HasValue)
							defaultStyleSet = reader.Value;
					}
				}
			}

			// detect circular references in the style set hierarchy
			for (int i = 0, styleSetCount = this.StyleSetCount; i < styleSetCount; i++)
			{
				StyleSetInfo s = (StyleSetInfo)this.styleSets[i];
				StyleSetInfo curBase = null;
				string nextName = s.BasedOn;
				// Example: A is based on B, B on A, and A comes first in the list. Walking from A
				// reaches B, then A, a cycle, so an exception is thrown, or A.BasedOn is cleared.
				// When B is checked next, its walk reaches A and stops, because A's BasedOn is now
				// null.
				while (TryGetStyleSet(nextName, out curBase))
				{
					if (curBase == s)
					{
						// circular reference
						if (parseInfo.CanThrowExceptions)
						{
							throw new InvalidOperationException(SR.GetString("StyleSetBasedOnHasCircularReference", s.Name));
						}
						else
						{
							s.BasedOn = null;
							break;
						}
					}
					nextName = curBase.BasedOn;
				}
			}

            // If the default style set we got is not valid,
            // then either throw an exception or clear it out
            // out as we did with the other errors above.
            // 
            if (null != this.defaultStyleSet && false == this.HasStyleSet(this.defaultStyleSet))
            {
                if (parseInfo.CanThrowExceptions)
                {
                    throw new InvalidOperationException(SR.GetString("InvalidDefaultStyleSet", this.defaultStyleSet));                    
                }
                else
                {
                    this.defaultStyleSet = null;
                }
            }

			// With ValidateAndDiscard, the shared value cache is emptied once loading finishes.
			if (loadOption == StyleLoadOption.ValidateAndDiscard)
				this.objectValueTable.Clear();
		}

		/// <summary>
		/// Linear search of the list by name using StyleUtilities.AreEqual. Returns -1 when no set
		/// matches or the list was never created.
		/// </summary>
		private int IndexOfStyleSet(string styleSetName)
		{
			if (this.styleSets != null)
			{
				for (int i = 0, count = this.styleSets.Count; i < count; i++)
				{
					string name = ((StyleSetInfo)this.styleSets[i]).Name;
					if (name != null && StyleUtilities.AreEqual(styleSetName, name))
						return i;
				}
			}

			return -1;
		}

		/// <summary>
		/// Returns false for a null or unknown name, which ends the BasedOn walks in CanUseBasedOn
		/// and Import.
		/// </summary>
		private bool TryGetStyleSet(string name, out StyleSetInfo styleSet)
		{
			styleSet = this.GetStyleSet(name);
			return styleSet != null;
		}

		#endregion //Private/Internal Methods

		#region Fields

		private ArrayList		styleSets;

		private Hashtable		styleSetsTable;
		/// <summary>
		/// Cache of shared values for StoreValue. It is emptied by ClearCachedObjects and after a
		/// ValidateAndDiscard import.
		/// </summary>
		private Hashtable		objectValueTable;
		private Hashtable		resourceTable;
		private Hashtable		styleSetTargetCompTable;	// the components are the keys to this table; the values are where the components are stored: style sets
		/// <summary>
		/// Null, or the name of a style set. The setter and Import both check that the name exists.
		/// </summary>
		private string			defaultStyleSet;

		#endregion //Fields

		#region IDisposable Members

		/// <summary>
		/// Has an empty body. ImportResources calls it on its temporary library, which leaves that
		/// library's contents unchanged.
		/// </summary>
		public void Dispose()
		{
		}

		#endregion
	}
}
