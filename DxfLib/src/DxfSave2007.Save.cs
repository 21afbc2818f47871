/*
 * Writes the active drawing to a DXF file, and separately rotates vectors about an axis.
 * dxfSaveModule stores the map-conversion settings, the document references and the selection-only
 * flag in shared fields. It then marks every item of the document's selection as selected. In
 * selection-only mode it stops with a message if no entity is selected. Otherwise it writes each
 * DXF section in turn to one writer. NextHandle gives each caller a fresh handle by incrementing
 * the shared LastHandle counter.
 */
namespace DxfLib
{
    using App.Text;
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;
    using ObjLib;
    using System;
    using System.Collections;
    using System.IO;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    public partial class DxfSave2007
    {
        private string NextHandle()
        {
            // The checked addition throws OverflowException instead of wrapping when LastHandle
            // reaches its maximum, so handles never repeat through wraparound.
            LastHandle = checked(LastHandle + 1);
            return LastHandle.ToString(StringTable.Text169());
        }

        public void dxfSaveModule(string FileName, object myMainForm1, object MyActivedoc1, object ToolStripKoordinat1, ref int ToplamEnt, bool mapConvert1, int KaynakEpsg1, int HedefEpgs1, bool secimdikkatealinsin1)
        {
            DxfState.SourceEpsg = KaynakEpsg1;
            DxfState.TargetEpsg = HedefEpgs1;
            DxfState.ConvertMap = mapConvert1;
            MainForm = RuntimeHelpers.GetObjectValue(myMainForm1);
            ActiveDoc = RuntimeHelpers.GetObjectValue(MyActivedoc1);
            SelectionOnly = secimdikkatealinsin1;

            if (DxfState.ConvertMap)
            {
                // The coordinate converter is only fetched when conversion is on, so
                // DxfState.Converter keeps whatever it held before when ConvertMap is false.
                DxfState.Converter = RuntimeHelpers.GetObjectValue(NewLateBinding.LateGet(ActiveDocHost.ActiveMainform1, null, StringTable.Text12(), new object[0], null, null, null));
            }

            // Mark every item of the active document's selection as selected.
            object document = NewLateBinding.LateGet(ActiveDocHost.ActiveDoc1, null, StringTable.Text21(), new object[0], null, null, null);
            object items = NewLateBinding.LateGet(document, null, StringTable.Text1066(), new object[0], null, null, null);
            // The last index is the collection count minus one; with a count of zero,
            // ForLoopInitObj returns false and the loop body never runs.
            object lastIndex = Operators.SubtractObject(NewLateBinding.LateGet(items, null, StringTable.Text14(), new object[0], null, null, null), 1);
            object loopControl = null;
            object index = null;
            if (ObjectFlowControl.ForLoopControl.ForLoopInitObj(index, 0, lastIndex, 1, ref loopControl, ref index))
            {
                do
                {
                    object currentDocument = NewLateBinding.LateGet(ActiveDocHost.ActiveDoc1, null, StringTable.Text21(), new object[0], null, null, null);
                    object[] arguments = new object[] { index };
                    // The late-bound call may pass the index argument by reference, so the index
                    // is copied back only when the call reports a write-back.
                    bool[] copyBack = new bool[] { true };
                    object item = NewLateBinding.LateGet(currentDocument, null, StringTable.Text1066(), arguments, null, null, copyBack);
                    if (copyBack[0])
                    {
                        index = RuntimeHelpers.GetObjectValue(arguments[0]);
                    }

                    // Each selection item is a pointer to a GCHandle whose target is an Entity, so
                    // the handle is resolved to reach the entity itself.
                    IntPtr pointer = item == null ? IntPtr.Zero : (IntPtr)item;
                    GCHandle handle = GCHandle.FromIntPtr(pointer);
                    ((Entity)handle.Target).Selected = true;
                }
                while (ObjectFlowControl.ForLoopControl.ForNextCheckObj(index, loopControl, ref index));
            }

            if (SelectionOnly)
            {
                int selectedCount = 0;
                object layerSource = NewLateBinding.LateGet(NewLateBinding.LateGet(NewLateBinding.LateGet(ActiveDoc, null, StringTable.Text21(), new object[0], null, null, null), null, StringTable.Text22(), new object[0], null, null, null), null, StringTable.Text649(), new object[0], null, null, null);
                foreach (Layers layer in (IEnumerable)layerSource)
                {
                    foreach (IntPtr entityPointer in layer.CollectionEntities)
                    {
                        GCHandle entityHandle = GCHandle.FromIntPtr(entityPointer);
                        Entity entity = (Entity)entityHandle.Target;
                        // Counting stops at the totals; only a count of zero matters below.
                        if (SelectionOnly && entity.Selected)
                        {
                            selectedCount = checked(selectedCount + 1);
                        }
                    }
                }

                if (selectedCount == 0)
                {
                    Interaction.MsgBox(StringTable.Text1067(), MsgBoxStyle.OkOnly, null);
                    // Returning here happens before the file is opened, so an existing file at
                    // FileName is left untouched.
                    return;
                }
            }

            // FileMode.Create creates the file or truncates an existing one.
            StreamWriter writer = new StreamWriter(File.Open(FileName, FileMode.Create));
            // Sections are written in the order DXF requires: header, classes, tables, blocks,
            // entities, objects, then the end-of-file marker. The file is closed even when a
            // section fails.
            try
            {
                DxfSaveHeader(writer);
                dxfsaveClasses(writer);
                dxfsaveTables(writer);
                dxfsaveBlocks(writer);
                dxfsaveEntities(writer);
                SaveObjects(writer);
                dxfEof(writer);
            }
            finally
            {
                writer.Close();
            }
        }

        /// <summary>
        /// Rotates Pt about the axis Vec through the origin by RotationAngle radians, as v(v·p) +
        /// (p − v(v·p))cos + (v×p)sin. The terms only reduce to this form when Vec has unit length.
        /// For example, Pt (1,0,0), Vec (0,0,1) and angle π/2 give dot 0, x 0, y 1 and z 0, so the
        /// result is (0,1,0).
        /// </summary>
        public Vector RotateVectorEksende(Vector Pt, Vector Vec, double RotationAngle)
        {
            double sin = Math.Sin(RotationAngle);
            double cos = Math.Cos(RotationAngle);
            // The dot product gives the component of Pt along the axis, which the rotation leaves
            // unchanged.
            double dot = Vec.X * Pt.X + Vec.Y * Pt.Y + Vec.Z * Pt.Z;

            double x = Vec.X * dot
                + (Pt.X * (Vec.Y * Vec.Y + Vec.Z * Vec.Z) - Vec.X * (Vec.Y * Pt.Y + Vec.Z * Pt.Z)) * cos
                + (-Vec.Z * Pt.Y + Vec.Y * Pt.Z) * sin;
            double y = Vec.Y * dot
                + (Pt.Y * (Vec.X * Vec.X + Vec.Z * Vec.Z) - Vec.Y * (Vec.X * Pt.X + Vec.Z * Pt.Z)) * cos
                + (Vec.Z * Pt.X - Vec.X * Pt.Z) * sin;
            double z = Vec.Z * dot
                + (Pt.Z * (Vec.X * Vec.X + Vec.Y * Vec.Y) - Vec.Z * (Vec.X * Pt.X + Vec.Y * Pt.Y)) * cos
                + (-Vec.Y * Pt.X + Vec.X * Pt.Y) * sin;

            return new Vector(x, y, z);
        }
    }
}
