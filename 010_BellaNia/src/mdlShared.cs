/*
 * Holds three serializable typed lists built on CollectionBase's untyped InnerList: one of Color
 * values and two of float values. Each list appends single values or whole arrays and copies its
 * contents back out with ToArray. The indexers return fallback values instead of failing on an
 * empty list. ToArray yields null rather than an empty array, so callers must check for null.
 */
using System;
using System.Collections;
using System.Drawing;
using Microsoft.VisualBasic.CompilerServices;

namespace BellaNia
{
    [StandardModule]
    public sealed class mdlShared
    {
        [Serializable]
        public class ColorArray : CollectionBase
        {

            public void Add(Color value)
            {
                this.InnerList.Add(value);
            }

            public void AddRange(Color[] vals)
            {
                Color val;
                foreach (Color val_loopVariable in vals)
                {
                    val = val_loopVariable;
                    this.InnerList.Add(val);
                }
            }

            /// <summary>
            /// Returns null, not a zero-length array, when empty; otherwise allocates Count slots
            /// (Count - 1 + 1 equals Count, so 3 items give a 3-element array) and copies them in
            /// order.
            /// </summary>
            public Color[] ToArray()
            {
                if (InnerList.Count > 0) {
                    Color[] returnArray = new Color[InnerList.Count - 1 + 1];
                    InnerList.CopyTo(returnArray, 0);
                    return returnArray;
                } else {
                    return null;
                }
            }

            /// <summary>
            /// Clears first, so every call leaves exactly two entries, Red at index 0 and Blue at
            /// index 1, discarding any earlier items.
            /// </summary>
            public void AddDefaults()
            {
                this.InnerList.Clear();
                this.InnerList.Add(Color.Red);
                this.InnerList.Add(Color.Blue);
            }

            public Color this[int iIndex] {
                get {
                    Color val = default(Color);

                    // On an empty list the getter skips indexing and returns default(Color), which
                    // is Color.Empty, rather than throwing.
                    if (this.InnerList.Count > 0)
                    {
                        // An out-of-range index on a non-empty list is caught and turned into
                        // Color.Black; with two items, index 5 yields Black, while an empty list
                        // yields Color.Empty.
                        try
                        {
                            object item = this.InnerList[iIndex];
                            val = item == null ? default(Color) : (Color)item;
                        }
                        catch (Exception ex)
                        {
                            // SetProjectError and ClearProjectError record and then reset the
                            // Visual Basic Err state around the fallback, so no error stays
                            // pending afterwards.
                            ProjectData.SetProjectError(ex);
                            val = Color.Black;
                            ProjectData.ClearProjectError();
                        }
                    }

                    return val;
                }

                set {
                    // Unlike the getter, the setter has no guard, so an index outside 0..Count-1
                    // throws from the underlying ArrayList.
                    this.InnerList[iIndex] = value;
                }
            }
        }

        [Serializable]
        public class BlendPositionArray : CollectionBase
        {
            public void Add(float value)
            {
                this.InnerList.Add(value);
            }

            public void AddRange(float[] vals)
            {
                float val;
                foreach (float val_loopVariable in vals)
                {
                    val = val_loopVariable;
                    this.InnerList.Add(val);
                }
            }

            public float[] ToArray()
            {
                if (InnerList.Count > 0) {
                    float[] returnArray = new float[InnerList.Count - 1 + 1];
                    InnerList.CopyTo(returnArray, 0);
                    return returnArray;
                } else {
                    return null;
                }
            }

            /// <summary>
            /// Removes every stored position; unlike ColorArray.AddDefaults it adds nothing back.
            /// </summary>
            public void Reset()
            {
                this.InnerList.Clear();
            }

            public float this[int iIndex] {
                get {
                    if (InnerList.Count > 0) {
                        // Conversions.ToSingle turns the stored object back into a float; only an
                        // empty list falls back to 0, so an out-of-range index on a non-empty list
                        // still throws.
                        return Conversions.ToSingle(InnerList[iIndex]);
                    } else {
                        return 0;
                    }
                }

                set {
                    // Writes to an empty list are silently dropped rather than added; the indexer
                    // only replaces existing slots, so use Add or AddRange to grow the list.
                    if (InnerList.Count > 0) {
                        InnerList[iIndex] = value;
                    }
                }
            }
        }

        /// <summary>
        /// Behaves like BlendPositionArray, including the 0 fallback and ignored writes when empty,
        /// but has no Reset, so entries are removed only through CollectionBase members such as
        /// Clear or RemoveAt.
        /// </summary>
        [Serializable]
        public class BlendFactorArray : CollectionBase
        {
            public void Add(float value)
            {
                this.InnerList.Add(value);
            }

            public void AddRange(float[] vals)
            {
                float val;
                foreach (float val_loopVariable in vals)
                {
                    val = val_loopVariable;
                    this.InnerList.Add(val);
                }
            }

            public float[] ToArray()
            {
                if (InnerList.Count > 0) {
                    float[] returnArray = new float[InnerList.Count - 1 + 1];
                    InnerList.CopyTo(returnArray, 0);
                    return returnArray;
                } else {
                    return null;
                }
            }

            public float this[int iIndex] {
                get {
                    if (InnerList.Count > 0) {
                        return Conversions.ToSingle(InnerList[iIndex]);
                    } else {
                        return 0;
                    }
                }

                set {
                    if (InnerList.Count > 0) {
                        InnerList[iIndex] = value;
                    }
                }
            }
        }
    }
}
