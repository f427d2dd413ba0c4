/*
 * Groups drawable items (primes), layer containers and nested child containers into one
 * selectable, rotatable unit with an overall bounding rectangle. Adding a prime or layer widens
 * Limits and inserts the item by DrawOrder. Adding a child also copies the child's primes and
 * layers into this container's own lists, so oPrimes and oLayers hold everything drawn, children
 * included. For that reason each serializer (ISerializable, XML and binary) writes only items not
 * owned by a child, and each loader rebuilds children through AddChildPrimeContainer, which merges
 * their items back. A hash of the binary form without IDs is made by switching GeneratingHashCode
 * on across the whole tree.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Runtime.Serialization;
using System.Text;
using System.Xml;

namespace DorroTo.RenderControl.Primes;

[Serializable]
public class PrimeContainer : WELLERIARenderControlBinarySerialization, ISerializable, IComparable
{
	private const short m_iBinarySerializeVersion = 1;

	/// <summary>
	/// SelectionOrder value meaning no order is set. Being int.MinValue, it loses every comparison
	/// in Absorb, so any set order replaces it.
	/// </summary>
	public const int SELECTIONORDER_NOTSET = int.MinValue;

	/// <summary>
	/// True while GenerateHashCode runs; GetBinarySerialization then leaves out ID.
	/// </summary>
	private bool m_bGeneratingHashCode;

	public Guid ID;

	/// <summary>
	/// AddPrime keeps this list in ascending DrawOrder. It also holds the primes copied in from
	/// child containers.
	/// </summary>
	public ArrayList oPrimes;

	public ArrayList oLayers;

	public bool TopOrder;

	public bool Selectable;

	public object Tag;

	/// <summary>
	/// Bounding rectangle of the added primes and layers. The first prime or layer added to an
	/// empty container replaces it instead of being unioned with it.
	/// </summary>
	public RectangleF Limits;

	public string sName;

	private int iSelectionOrder = int.MinValue;

	private float m_fRotationAngle;

	private bool m_bAllowRotation;

	private ArrayList m_oValidRotationAngles;

	private PrimeContainerList m_lChildren;

	/// <summary>
	/// Stays -1 until it is set or loaded.
	/// </summary>
	private int m_iDrawingReferenceID;

	public PrimeContainer()
	{
		oPrimes = new ArrayList();
		oLayers = new ArrayList();
		TopOrder = false;
		Selectable = true;
		sName = "";
		ID = Guid.NewGuid();
		m_bAllowRotation = true;
		m_fRotationAngle = 0f;
		m_oValidRotationAngles = new ArrayList();
		m_lChildren = new PrimeContainerList();
		Limits = new Rectangle(0, 0, 0, 0);
		m_iDrawingReferenceID = -1;
	}

	/// <summary>
	/// Deserialization constructor for the ISerializable path. ID through Limits are read without a
	/// fallback. Each later field has its own try block, so a stream that lacks it gets a default
	/// instead of failing.
	/// </summary>
	private PrimeContainer(SerializationInfo info, StreamingContext c)
	{
		object value = info.GetValue("ID", typeof(Guid));
		ID = (Guid)value;
		value = info.GetValue("oPrimes", typeof(ArrayList));
		oPrimes = (ArrayList)value;
		value = info.GetValue("oLayers", typeof(ArrayList));
		oLayers = (ArrayList)value;
		value = info.GetValue("TopOrder", typeof(bool));
		TopOrder = (bool)value;
		value = info.GetValue("Selectable", typeof(bool));
		Selectable = (bool)value;
		value = info.GetValue("Tag", typeof(object));
		Tag = value;
		value = info.GetValue("Limits", typeof(RectangleF));
		Limits = (RectangleF)value;
		try
		{
			value = info.GetValue("sName", typeof(string));
			sName = (string)value;
		}
		catch
		{
			sName = "";
		}
		try
		{
			value = info.GetValue("RotationAngle", typeof(float));
			m_fRotationAngle = (float)value;
		}
		catch
		{
			m_fRotationAngle = 0f;
		}
		try
		{
			value = info.GetValue("AllowRotation", typeof(bool));
			m_bAllowRotation = (bool)value;
		}
		catch
		{
			m_bAllowRotation = true;
		}
		try
		{
			value = info.GetValue("ValidRotationAngles", typeof(ArrayList));
			m_oValidRotationAngles = (ArrayList)value;
		}
		catch
		{
			m_oValidRotationAngles = new ArrayList();
		}
		try
		{
			// Assigning through the Children setter rather than the field merges each child's
			// primes and layers into oPrimes, oLayers and Limits. Only items not owned by a child
			// were stored, and AddPrime and AddLayer skip items already present, so nothing is
			// doubled.
			value = info.GetValue("ChildPrimeContainers", typeof(PrimeContainerList));
			Children = (PrimeContainerList)value;
		}
		catch
		{
			m_lChildren = new PrimeContainerList();
		}
		try
		{
			value = info.GetValue("SelectionOrder", typeof(int));
			iSelectionOrder = (int)value;
		}
		catch
		{
			iSelectionOrder = int.MinValue;
		}
		// If this entry is missing, the field keeps 0, because this constructor does not run the
		// parameterless one that sets -1.
		try
		{
			value = info.GetValue("DrawingReferenceID", typeof(int));
			m_iDrawingReferenceID = (int)value;
		}
		catch
		{
		}
	}

	/// <summary>
	/// Searches recursively: first its own primes for a DrawRegion holding an image region, then
	/// each layer, then each child container.
	/// </summary>
	public bool ContainsImageRegion()
	{
		foreach (ADrawItems oPrime in oPrimes)
		{
			if (oPrime.PrimeType == PrimeTypes.DrawRegion && ((DrawRegion)(object)oPrime).ContainsRegion(DrawRegion.RegionType.Image))
			{
				return true;
			}
		}
		foreach (LayerContainer oLayer in oLayers)
		{
			if (oLayer.ContainsImageRegion())
			{
				return true;
			}
		}
		foreach (PrimeContainer item in m_lChildren)
		{
			if (item.ContainsImageRegion())
			{
				return true;
			}
		}
		return false;
	}

	/// <summary>
	/// Looks only at this container's primes and at its layers' primes. Children are not visited,
	/// so their meshes count only through the copies AddChildPrimeContainer put into oPrimes.
	/// </summary>
	public bool Contains3DPrimes()
	{
		foreach (IDrawItems oPrime in oPrimes)
		{
			if (oPrime.PrimeType == PrimeTypes.Draw3DMesh)
			{
				return true;
			}
		}
		foreach (LayerContainer oLayer in oLayers)
		{
			foreach (IDrawItems oPrime2 in oLayer.oPrimes)
			{
				if (oPrime2.PrimeType == PrimeTypes.Draw3DMesh)
				{
					return true;
				}
			}
		}
		return false;
	}

	/// <summary>
	/// Setting the flag pushes the same value down to every prime, child and layer, so the whole
	/// tree serializes in hashing mode together.
	/// </summary>
	internal bool GeneratingHashCode
	{
		get
		{
			return m_bGeneratingHashCode;
		}
		set
		{
			m_bGeneratingHashCode = value;
			foreach (ADrawItems oPrime in oPrimes)
			{
				oPrime.GeneratingHashCode = value;
			}
			foreach (PrimeContainer child in Children)
			{
				child.GeneratingHashCode = value;
			}
			foreach (LayerContainer oLayer in oLayers)
			{
				oLayer.GeneratingHashCode = value;
			}
		}
	}

	/// <summary>
	/// Hashes the binary serialization with the container IDs left out, so containers that differ
	/// only in those IDs hash alike. The finally block clears the flag across the tree even if
	/// serialization throws.
	/// </summary>
	public uint GenerateHashCode()
	{
		try
		{
			GeneratingHashCode = true;
			return HashCalculation.Hash(GetBinarySerialization());
		}
		finally
		{
			GeneratingHashCode = false;
		}
	}

	/// <summary>
	/// Returns 0 when both containers hold the same number of layers and of primes, and each of
	/// this container's layers and primes has some item of the same kind in obj that compares
	/// equal. Otherwise it returns -1, and it never returns a positive value. Matches are not
	/// paired off, and an item that is not IComparable never matches. obj must be a PrimeContainer
	/// or the cast throws.
	/// </summary>
	public int CompareTo(object obj)
	{
		int num = 0;
		PrimeContainer primeContainer = (PrimeContainer)obj;
		if (oLayers.Count == primeContainer.oLayers.Count)
		{
			int i = 0;
			while (i < oLayers.Count)
			{
				bool flag = false;
				object obj2 = oLayers[i];
				if (obj2 is IComparable)
				{
					IComparable comparable = (IComparable)obj2;
					for (int j = 0; j < primeContainer.oLayers.Count; j++)
					{
						object obj3 = primeContainer.oLayers[j];
						if (obj3 is IComparable)
						{
							IComparable comparable2 = (IComparable)obj3;
							if (comparable.CompareTo(comparable2) == 0)
							{
								flag = true;
							}
						}
					}
				}
				if (!flag)
				{
					num = -1;
					break;
				}
				i++;
			}
		}
		else
		{
			num = -1;
		}
		if (num == 0)
		{
			if (oPrimes.Count == primeContainer.oPrimes.Count)
			{
				for (int k = 0; k < oPrimes.Count; k++)
				{
					bool flag2 = false;
					object obj4 = oPrimes[k];
					if (obj4 is IComparable)
					{
						IComparable comparable3 = (IComparable)obj4;
						for (int l = 0; l < primeContainer.oPrimes.Count; l++)
						{
							object obj5 = primeContainer.oPrimes[l];
							if (obj5 is IComparable)
							{
								IComparable comparable4 = (IComparable)obj5;
								if (comparable3.CompareTo(comparable4) == 0)
								{
									flag2 = true;
								}
							}
						}
					}
					if (!flag2)
					{
						num = -1;
						break;
					}
				}
			}
			else
			{
				num = -1;
			}
		}
		return num;
	}

	public PrimeContainerList Children
	{
		get
		{
			return m_lChildren;
		}
		// Replaces the child list, then runs AddChildPrimeContainer on each entry. Its Contains
		// check prevents re-adding, so the net effect is merging each child's primes and layers
		// into this container and widening Limits. Items from any earlier children stay in oPrimes
		// and oLayers.
		set
		{
			m_lChildren = value;
			foreach (PrimeContainer item in m_lChildren)
			{
				AddChildPrimeContainer(item);
			}
		}
	}

	public bool AllowRotation
	{
		get
		{
			return m_bAllowRotation;
		}
		set
		{
			m_bAllowRotation = value;
		}
	}

	public float RotationAngle
	{
		get
		{
			return m_fRotationAngle;
		}
		set
		{
			m_fRotationAngle = value;
		}
	}

	public int SelectionOrder
	{
		get
		{
			return iSelectionOrder;
		}
		set
		{
			iSelectionOrder = value;
		}
	}

	public int DrawingReferenceID
	{
		get
		{
			return m_iDrawingReferenceID;
		}
		set
		{
			m_iDrawingReferenceID = value;
		}
	}

	public ArrayList ValidRotationAngles
	{
		get
		{
			return m_oValidRotationAngles;
		}
		set
		{
			m_oValidRotationAngles = value;
		}
	}

	/// <summary>
	/// Brings the angle into the range 0 to 360 before storing it. For example, -90 becomes 270 and
	/// 450 becomes 90, while 360 itself is kept as 360. An angle already listed (compared by float
	/// value) is not added again.
	/// </summary>
	public void AddValidRotationAngle(float Angle)
	{
		for (; Angle < 0f; Angle += 360f)
		{
		}
		for (; Angle > 360f; Angle -= 360f)
		{
		}
		if (!m_oValidRotationAngles.Contains(Angle))
		{
			m_oValidRotationAngles.Add(Angle);
		}
	}

	/// <summary>
	/// Uses the same normalization, so removing -90 removes a stored 270.
	/// </summary>
	public void RemoveValidRotationAngle(float Angle)
	{
		for (; Angle < 0f; Angle += 360f)
		{
		}
		for (; Angle > 360f; Angle -= 360f)
		{
		}
		if (m_oValidRotationAngles.Contains(Angle))
		{
			m_oValidRotationAngles.Remove(Angle);
		}
	}

	public void ClearValidRotationAngles()
	{
		m_oValidRotationAngles.Clear();
	}

	/// <summary>
	/// Stores only the primes and layers not owned by a child. The child list is stored whole, and
	/// the deserialization constructor merges the children back through the Children setter.
	/// </summary>
	public void GetObjectData(SerializationInfo info, StreamingContext context)
	{
		info.AddValue("ID", ID);
		info.AddValue("oPrimes", PrimesNotInChildren());
		info.AddValue("oLayers", LayersNotInChildren());
		info.AddValue("TopOrder", TopOrder);
		info.AddValue("Selectable", Selectable);
		info.AddValue("Tag", Tag);
		info.AddValue("Limits", Limits);
		info.AddValue("sName", sName);
		info.AddValue("RotationAngle", m_fRotationAngle);
		info.AddValue("AllowRotation", m_bAllowRotation);
		info.AddValue("ValidRotationAngles", m_oValidRotationAngles);
		info.AddValue("SelectionOrder", iSelectionOrder);
		info.AddValue("DrawingReferenceID", m_iDrawingReferenceID);
		info.AddValue("ChildPrimeContainers", m_lChildren);
	}

	/// <summary>
	/// Emptying both lists makes the next AddPrime or AddLayer start Limits afresh. Rotation
	/// settings, valid angles and selection order are kept.
	/// </summary>
	public void ClearPrimes()
	{
		Limits = new Rectangle(0, 0, 0, 0);
		oPrimes.Clear();
		oLayers.Clear();
		m_lChildren.Clear();
	}

	/// <summary>
	/// Returns, in their current order, the layers that no child lists in its own oLayers. A layer
	/// held by a child is left out because that child writes it. The work grows with layers times
	/// children.
	/// </summary>
	private ArrayList LayersNotInChildren()
	{
		ArrayList arrayList = new ArrayList(oLayers.Count);
		foreach (object oLayer in oLayers)
		{
			bool flag = false;
			foreach (PrimeContainer item in m_lChildren)
			{
				if (item.oLayers.Contains(oLayer))
				{
					flag = true;
					break;
				}
			}
			if (!flag)
			{
				arrayList.Add(oLayer);
			}
		}
		return arrayList;
	}

	/// <summary>
	/// Same filter as LayersNotInChildren, applied to the primes.
	/// </summary>
	private ArrayList PrimesNotInChildren()
	{
		ArrayList arrayList = new ArrayList(oPrimes.Count);
		foreach (object oPrime in oPrimes)
		{
			bool flag = false;
			foreach (PrimeContainer item in m_lChildren)
			{
				if (item.oPrimes.Contains(oPrime))
				{
					flag = true;
					break;
				}
			}
			if (!flag)
			{
				arrayList.Add(oPrime);
			}
		}
		return arrayList;
	}

	/// <summary>
	/// Ignores a layer that is already present. o must be a LayerContainer or the cast throws. The
	/// first layer or prime added to an empty container sets Limits; later ones are unioned in.
	/// </summary>
	public void AddLayer(object o)
	{
		if (oLayers.Contains(o))
		{
			return;
		}
		LayerContainer layerContainer = (LayerContainer)o;
		RectangleF limits = layerContainer.Limits;
		if (oPrimes.Count == 0 && oLayers.Count == 0)
		{
			Limits = limits;
		}
		else
		{
			Limits = RectangleF.Union(Limits, limits);
		}
		// Scans from the end for the last layer whose DrawOrder is not above the new one and
		// inserts just after it, so equal orders keep insertion order. For example, existing
		// orders 1, 2, 2, 5 and a new 2 give index 3. If every existing layer has a higher order,
		// the new layer goes to index 0.
		int num = 0;
		for (int num2 = oLayers.Count - 1; num2 >= 0; num2--)
		{
			LayerContainer layerContainer2 = (LayerContainer)oLayers[num2];
			if (layerContainer.DrawOrder >= layerContainer2.DrawOrder)
			{
				num = num2 + 1;
				break;
			}
		}
		oLayers.Insert(num, layerContainer);
	}

	/// <summary>
	/// Works like AddLayer, taking bounds from GetThisPrimeRect; o must implement IDrawItems.
	/// </summary>
	public void AddPrime(object o)
	{
		if (oPrimes.Contains(o))
		{
			return;
		}
		IDrawItems drawItems = (IDrawItems)o;
		RectangleF thisPrimeRect = drawItems.GetThisPrimeRect();
		if (oPrimes.Count == 0 && oLayers.Count == 0)
		{
			Limits = thisPrimeRect;
		}
		else
		{
			Limits = RectangleF.Union(Limits, thisPrimeRect);
		}
		int num = 0;
		for (int num2 = oPrimes.Count - 1; num2 >= 0; num2--)
		{
			IDrawItems drawItems2 = (IDrawItems)oPrimes[num2];
			if (drawItems.DrawOrder >= drawItems2.DrawOrder)
			{
				num = num2 + 1;
				break;
			}
		}
		oPrimes.Insert(num, drawItems);
	}

	/// <summary>
	/// Adds pc to the child list only once, but always merges its current primes and layers.
	/// Calling it again after pc has gained items therefore picks up the new ones, while AddPrime
	/// and AddLayer skip those already present.
	/// </summary>
	public void AddChildPrimeContainer(PrimeContainer pc)
	{
		if (!m_lChildren.Contains(pc))
		{
			m_lChildren.Add(pc);
		}
		foreach (object oPrime in pc.oPrimes)
		{
			AddPrime(oPrime);
		}
		foreach (object oLayer in pc.oLayers)
		{
			AddLayer(oLayer);
		}
	}

	/// <summary>
	/// Shallow copy: the clone shares oPrimes, oLayers and the child list with this container, so
	/// changes to those lists through either one show in both. Only ValidRotationAngles gets its
	/// own list. ID and Tag are the same values.
	/// </summary>
	public PrimeContainer SmartClone()
	{
		PrimeContainer primeContainer = new PrimeContainer
		{
			ID = ID,
			oPrimes = oPrimes,
			oLayers = oLayers,
			TopOrder = TopOrder,
			Selectable = Selectable,
			Limits = Limits,
			Tag = Tag,
			sName = sName,
			AllowRotation = m_bAllowRotation,
			RotationAngle = m_fRotationAngle
		};
		primeContainer.ValidRotationAngles.AddRange(ValidRotationAngles);
		primeContainer.m_lChildren = m_lChildren;
		primeContainer.iSelectionOrder = iSelectionOrder;
		primeContainer.DrawingReferenceID = m_iDrawingReferenceID;
		return primeContainer;
	}

	/// <summary>
	/// Deep copy that keeps the same ID. Its own primes and layers (those not in children) are
	/// cloned and appended in order without recomputing Limits. Each child is then cloned
	/// recursively and added through AddChildPrimeContainer, so the clone's lists point at the
	/// cloned child items, not the originals. Tag is shared, not cloned.
	/// </summary>
	public PrimeContainer GetClone()
	{
		PrimeContainer primeContainer = new PrimeContainer();
		primeContainer.ID = ID;
		primeContainer.TopOrder = TopOrder;
		primeContainer.Selectable = Selectable;
		primeContainer.Limits = Limits;
		primeContainer.Tag = Tag;
		primeContainer.sName = sName;
		primeContainer.AllowRotation = AllowRotation;
		primeContainer.RotationAngle = m_fRotationAngle;
		primeContainer.ValidRotationAngles.AddRange(ValidRotationAngles);
		primeContainer.SelectionOrder = SelectionOrder;
		primeContainer.DrawingReferenceID = DrawingReferenceID;
		foreach (object item in PrimesNotInChildren())
		{
			object clone = PrimeHelper.GetClone(item);
			primeContainer.oPrimes.Add(clone);
		}
		foreach (object item2 in LayersNotInChildren())
		{
			LayerContainer clone2 = ((LayerContainer)item2).GetClone();
			primeContainer.oLayers.Add(clone2);
		}
		// The child merge unions child bounds into the copied Limits. If this container has no
		// items of its own, the first child item replaces Limits instead.
		foreach (PrimeContainer item3 in m_lChildren)
		{
			primeContainer.AddChildPrimeContainer(item3.GetClone());
		}
		return primeContainer;
	}

	/// <summary>
	/// Merges another container's primes and layers without taking over its child list. oPC's
	/// children's items come along only because they are already in oPC's own lists.
	/// </summary>
	public void Absorb(PrimeContainer oPC)
	{
		foreach (object oPrime in oPC.oPrimes)
		{
			AddPrime(oPrime);
		}
		foreach (LayerContainer oLayer in oPC.oLayers)
		{
			AddLayer(oLayer);
		}
		// Rotation stays allowed only if both allow it. SelectionOrder takes the larger value; for
		// example, NOTSET here and 3 in oPC give 3.
		AllowRotation &= oPC.AllowRotation;
		if (SelectionOrder < oPC.SelectionOrder)
		{
			SelectionOrder = oPC.SelectionOrder;
		}
	}

	/// <summary>
	/// The writer is flushed and closed before the builder is read, so all output is in the string.
	/// </summary>
	public string GetSerialization()
	{
		StringBuilder stringBuilder = new StringBuilder();
		XmlWriter writer = XmlWriter.Create(stringBuilder, XmlSettingHelper.GetSettings());
		GetSerialization(writer);
		writer.Flush();
		writer.Close();
		return stringBuilder.ToString();
	}

	/// <summary>
	/// Writes one PrimeContainer element with version "1", putting each simple value in a "value"
	/// attribute. Limits and float values use the invariant culture. Primes and layers owned by
	/// children are left out, and children nest as full PrimeContainer elements, matching what
	/// LoadSerialization expects.
	/// </summary>
	public void GetSerialization(XmlWriter myXmlTextWriter)
	{
		myXmlTextWriter.WriteStartElement("PrimeContainer");
		myXmlTextWriter.WriteAttributeString("version", "1");
		IFormatProvider invariantCulture = CultureInfo.InvariantCulture;
		myXmlTextWriter.WriteStartElement("ID");
		myXmlTextWriter.WriteAttributeString("value", ID.ToString());
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("TopOrder");
		myXmlTextWriter.WriteAttributeString("value", TopOrder.ToString());
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("Selectable");
		myXmlTextWriter.WriteAttributeString("value", Selectable.ToString());
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("Limits");
		myXmlTextWriter.WriteStartAttribute("value");
		MyUtility.ConvertRectFToString(Limits, invariantCulture, myXmlTextWriter);
		myXmlTextWriter.WriteEndAttribute();
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("sName");
		myXmlTextWriter.WriteAttributeString("value", sName);
		myXmlTextWriter.WriteEndElement();
		ArrayList arrayList = PrimesNotInChildren();
		myXmlTextWriter.WriteStartElement("oPrimes");
		foreach (object item in arrayList)
		{
			((IDrawItems)item).GetSerialization(myXmlTextWriter);
		}
		myXmlTextWriter.WriteEndElement();
		ArrayList arrayList2 = LayersNotInChildren();
		myXmlTextWriter.WriteStartElement("oLayers");
		foreach (object item2 in arrayList2)
		{
			((LayerContainer)item2).GetSerialization(myXmlTextWriter);
		}
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("Children");
		foreach (object item3 in m_lChildren)
		{
			((PrimeContainer)item3).GetSerialization(myXmlTextWriter);
		}
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("RotationAngle");
		myXmlTextWriter.WriteAttributeString("value", m_fRotationAngle.ToString(invariantCulture));
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("AllowRotation");
		myXmlTextWriter.WriteAttributeString("value", m_bAllowRotation.ToString());
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("SelectionOrder");
		myXmlTextWriter.WriteAttributeString("value", iSelectionOrder.ToString());
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("DrawingReferenceID");
		myXmlTextWriter.WriteAttributeString("value", m_iDrawingReferenceID.ToString());
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteStartElement("ValidRotationAngles");
		for (int i = 0; i < m_oValidRotationAngles.Count; i++)
		{
			float num = (float)m_oValidRotationAngles[i];
			myXmlTextWriter.WriteStartElement("ValidRotationAngle");
			myXmlTextWriter.WriteAttributeString("value", num.ToString(invariantCulture));
			myXmlTextWriter.WriteEndElement();
		}
		myXmlTextWriter.WriteEndElement();
		myXmlTextWriter.WriteEndElement();
	}

	public void LoadSerialization(string serializedData)
	{
		XmlDocument xmlDocument = new XmlDocument();
		xmlDocument.XmlResolver = null;
		xmlDocument.LoadXml(serializedData);
		XmlNode node = xmlDocument.DocumentElement;
		LoadSerialization(node);
	}

	/// <summary>
	/// Finds elements by name, so their order does not matter. A CultureInfo attribute on the
	/// element, which GetSerialization never writes, changes the provider used for Limits and float
	/// values. ID, TopOrder, Selectable and Limits are read without a null check, and oLayers is
	/// dereferenced directly. The remaining elements are optional.
	/// </summary>
	public void LoadSerialization(XmlNode node)
	{
		IFormatProvider provider = CultureInfo.InvariantCulture;
		if (node.Attributes != null)
		{
			XmlNode namedItem = node.Attributes.GetNamedItem("CultureInfo");
			if (namedItem != null)
			{
				provider = new CultureInfo(namedItem.Value, useUserOverride: true);
			}
		}
		XmlNode xmlNode = node.SelectSingleNode("ID");
		ID = new Guid(MyUtility.GetAttrValue(xmlNode, 0));
		xmlNode = node.SelectSingleNode("TopOrder");
		TopOrder = bool.Parse(MyUtility.GetAttrValue(xmlNode, 0));
		xmlNode = node.SelectSingleNode("Selectable");
		Selectable = bool.Parse(MyUtility.GetAttrValue(xmlNode, 0));
		xmlNode = node.SelectSingleNode("SelectionOrder");
		if (xmlNode != null)
		{
			// TryParse sets the field to 0, not NOTSET, when the text is not a valid integer. A
			// missing element leaves the current value.
			int.TryParse(MyUtility.GetAttrValue(xmlNode, 0), out iSelectionOrder);
		}
		xmlNode = node.SelectSingleNode("DrawingReferenceID");
		if (xmlNode != null)
		{
			int.TryParse(MyUtility.GetAttrValue(xmlNode, 0), out m_iDrawingReferenceID);
		}
		xmlNode = node.SelectSingleNode("Limits");
		Limits = MyUtility.ConvertStringToRectF(MyUtility.GetAttrValue(xmlNode, 0), provider);
		xmlNode = node.SelectSingleNode("sName");
		if (xmlNode != null)
		{
			sName = MyUtility.GetAttrValue(xmlNode, 0);
		}
		else
		{
			sName = "";
		}
		xmlNode = node.SelectSingleNode("oPrimes");
		LayerContainer.LoadPrimesListSerialization(xmlNode, oPrimes);
		xmlNode = node.SelectSingleNode("oLayers");
		// Layers are appended in file order with Add rather than AddLayer, so they neither widen
		// Limits nor get re-sorted. They follow any layers the instance already holds.
		for (int i = 0; i < xmlNode.ChildNodes.Count; i++)
		{
			XmlNode node2 = xmlNode.ChildNodes[i];
			LayerContainer layerContainer = new LayerContainer();
			layerContainer.LoadSerialization(node2);
			oLayers.Add(layerContainer);
		}
		xmlNode = node.SelectSingleNode("RotationAngle");
		if (xmlNode != null)
		{
			m_fRotationAngle = float.Parse(MyUtility.GetAttrValue(xmlNode, 0), provider);
		}
		else
		{
			m_fRotationAngle = 0f;
		}
		xmlNode = node.SelectSingleNode("AllowRotation");
		if (xmlNode != null)
		{
			m_bAllowRotation = bool.Parse(MyUtility.GetAttrValue(xmlNode, 0));
		}
		else
		{
			m_bAllowRotation = true;
		}
		// When present, this element replaces the angle list; when absent, the current list stays.
		xmlNode = node.SelectSingleNode("ValidRotationAngles");
		if (xmlNode != null)
		{
			m_oValidRotationAngles = new ArrayList();
			foreach (XmlNode childNode in xmlNode.ChildNodes)
			{
				m_oValidRotationAngles.Add(float.Parse(MyUtility.GetAttrValue(childNode, 0), provider));
			}
		}
		// Children are rebuilt from scratch. Each loaded child goes through
		// AddChildPrimeContainer, which merges its primes and layers (written only under the
		// child) back into this container's lists and Limits.
		m_lChildren = new PrimeContainerList();
		xmlNode = node.SelectSingleNode("Children");
		if (xmlNode == null)
		{
			return;
		}
		foreach (XmlNode childNode2 in xmlNode.ChildNodes)
		{
			PrimeContainer primeContainer = new PrimeContainer();
			primeContainer.LoadSerialization(childNode2);
			AddChildPrimeContainer(primeContainer);
		}
	}

	/// <summary>
	/// The field order here must match LoadBinarySerialization exactly. Each list is preceded by
	/// its count, each prime by its PrimeType as an int, and children are written recursively in
	/// full.
	/// </summary>
	protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
	{
		writer.WriteOptimized((short)1);
		// ID is left out while hashing, so output written in this mode cannot be read back by
		// LoadBinarySerialization, which always reads a Guid.
		if (!GeneratingHashCode)
		{
			writer.Write(ID);
		}
		writer.Write(TopOrder);
		writer.Write(Selectable);
		writer.Write(Limits.X);
		writer.Write(Limits.Y);
		writer.Write(Limits.Width);
		writer.Write(Limits.Height);
		writer.Write(sName);
		ArrayList arrayList = PrimesNotInChildren();
		writer.Write(arrayList.Count);
		foreach (ADrawItems item in arrayList)
		{
			writer.Write(Convert.ToInt32(item.PrimeType));
			item.GetBinarySerialization(writer);
		}
		ArrayList arrayList2 = LayersNotInChildren();
		writer.Write(arrayList2.Count);
		foreach (object item2 in arrayList2)
		{
			((LayerContainer)item2).GetBinarySerialization(writer);
		}
		writer.Write(m_lChildren.Count);
		foreach (object item3 in m_lChildren)
		{
			((PrimeContainer)item3).GetBinarySerialization(writer);
		}
		writer.Write(m_fRotationAngle);
		writer.Write(m_bAllowRotation);
		writer.Write(iSelectionOrder);
		writer.Write(m_iDrawingReferenceID);
		writer.Write(m_oValidRotationAngles.Count);
		for (int i = 0; i < m_oValidRotationAngles.Count; i++)
		{
			float value = (float)m_oValidRotationAngles[i];
			writer.Write(value);
		}
		return SerializationWriter.ReturnData(writer, CalledFromParent);
	}

	/// <summary>
	/// Checks for version 1 and throws on any other, then reads the fields in write order. Layers
	/// are appended, children are merged through AddChildPrimeContainer as in the XML loader, and
	/// angles are appended to the existing list.
	/// </summary>
	protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
	{
		if (reader.ReadOptimizedInt16() != 1)
		{
			throw new Exception(SerializationReader.GetVersionMismatchMessage());
		}
		ID = reader.ReadGuid();
		TopOrder = reader.ReadBoolean();
		Selectable = reader.ReadBoolean();
		Limits = new RectangleF(reader.ReadSingle(), reader.ReadSingle(), reader.ReadSingle(), reader.ReadSingle());
		sName = reader.ReadString();
		LayerContainer.LoadPrimesListSerialization(reader, oPrimes);
		int num = reader.ReadInt32();
		for (int i = 0; i < num; i++)
		{
			LayerContainer layerContainer = new LayerContainer();
			layerContainer.LoadBinarySerialization(reader);
			oLayers.Add(layerContainer);
		}
		int num2 = reader.ReadInt32();
		for (int j = 0; j < num2; j++)
		{
			PrimeContainer primeContainer = new PrimeContainer();
			primeContainer.LoadBinarySerialization(reader);
			AddChildPrimeContainer(primeContainer);
		}
		m_fRotationAngle = reader.ReadSingle();
		m_bAllowRotation = reader.ReadBoolean();
		iSelectionOrder = reader.ReadInt32();
		m_iDrawingReferenceID = reader.ReadInt32();
		int num3 = reader.ReadInt32();
		for (int k = 0; k < num3; k++)
		{
			float item = reader.ReadSingle();
			m_oValidRotationAngles.Add(item);
		}
		// Only a call not made from a parent closes the reader, so the caller that owns the stream
		// ends it.
		if (!CalledFromParent)
		{
			reader.Close();
		}
	}

	/// <summary>
	/// The LimitsContains overloads test a point against Limits only, through PrimeHelper, not
	/// against the individual primes.
	/// </summary>
	public bool LimitsContains(PointF Point, bool AllowPointsOnBorder)
	{
		return PrimeHelper.LimitsContains(Point, AllowPointsOnBorder, Limits);
	}

	public bool LimitsContains(PointF Point, bool AllowPointsOnBorder, float fTolerance)
	{
		return PrimeHelper.LimitsContains(Point, AllowPointsOnBorder, Limits, fTolerance);
	}

	public bool LimitsContains(float x, float y, bool AllowPointsOnBorder)
	{
		return PrimeHelper.LimitsContains(x, y, AllowPointsOnBorder, Limits);
	}

	public bool LimitsContains(float x, float y, bool AllowPointsOnBorder, float fTolerance)
	{
		return PrimeHelper.LimitsContains(x, y, AllowPointsOnBorder, Limits, fTolerance);
	}

	/// <summary>
	/// Collects IDs from a mixed list. A selectable container adds its own ID, then, recursively,
	/// any IDs from its children not yet listed; a child adds its ID only if it is selectable
	/// itself. A drawable item adds its ID without a duplicate check. Other objects are skipped.
	/// </summary>
	public static List<Guid> GetPrimeContainerIDs(ArrayList primes)
	{
		List<Guid> list = new List<Guid>();
		foreach (object prime in primes)
		{
			if (prime is PrimeContainer)
			{
				PrimeContainer primeContainer = (PrimeContainer)prime;
				if (primeContainer.Selectable)
				{
					list.Add(primeContainer.ID);
				}
				foreach (Guid primeContainerID in GetPrimeContainerIDs(primeContainer.Children))
				{
					if (!list.Contains(primeContainerID))
					{
						list.Add(primeContainerID);
					}
				}
			}
			else if (prime is ADrawItems)
			{
				ADrawItems aDrawItems = (ADrawItems)prime;
				list.Add(aDrawItems.ID);
			}
		}
		return list;
	}
}
