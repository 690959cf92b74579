// Stands in for DevExpress XtraReports' layout files (.repx): the stand-in's own plain XML layout,
// read by XtraReport.LoadLayout and written by SaveLayout.
//
//   <XtraReport Name="..." ReportUnit="HundredthsOfAnInch" PaperKind="Letter" Landscape="false"
//               Margins="left,right,top,bottom" [DataMember="table"]>
//     <Parameters><Parameter Name="Year" ParameterType="Int32" Value="2020" [Visible="false"] [Description="..."] /></Parameters>
//     <TopMarginBand|ReportHeaderBand|PageHeaderBand|DetailBand|PageFooterBand|ReportFooterBand|BottomMarginBand
//         Name="..." Height="30" [Visible="false"]>
//       <XRLabel Name="cReportTitle" Bounds="x,y,width,height" [Text="..."] [Field="Column"] [Format="{0:d}"]
//                [Font="Arial, 12pt, style=Bold"] [ForeColor="Red"] [BackColor="..."] [Borders="All"] [TextAlignment="MiddleCenter"] [Tag="..."] />
//       <XRPictureBox Name="cLogo" Bounds="..." />
//       <XRSubreport Name="stored report id" Bounds="..." [Tag="ParentID=&lt;%ID%&gt;"] />
//       <XRChart Name="chart1" Bounds="..." [PaletteName="Default"]>
//         <Collection Property="Series"><Item Name="Sales" ArgumentDataMember="Month" ValueDataMembersSerializable="Amount" [View.Color="Red"] /></Collection>
//       </XRChart>
//       <Control Type="Namespace.Class, Assembly" Name="..." Bounds="..." Property="value" ...>
//         <Collection Property="ListProperty"><Item Property="value" ... /></Collection>
//       </Control>
//     </...Band>
//   </XtraReport>
// Bounds are in the report's unit. Any other attribute sets the public property of that name
// (dotted names reach into sub-objects) from its invariant text; a property whose type is a report
// control takes the Name of another control of the layout.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml.Linq;
using DevExpress.XtraPrinting;
using DevExpress.XtraReports.Parameters;

namespace DevExpress.XtraReports.UI
{
    /// <summary>
    /// Load replaces the report's bands and parameters with those read from the XML, then sets each
    /// attribute by reflection: dotted names walk sub-objects, and values go through the property
    /// type's invariant type converter. Parameter values are converted separately, with the
    /// invariant culture, to the CLR type that matches ParameterType. A property whose type is a
    /// report control is not set during the read; it is queued and set only after every band is
    /// built. It is then looked up by name, ignoring case, among the controls placed directly in
    /// bands, so it may name a control that appears later in the layout. Save writes the same shape
    /// and leaves out attributes that hold their usual values. For control classes from other
    /// assemblies, it writes a Control element with Type plus each property that differs from a new
    /// instance.
    /// </summary>
    internal static class ReportLayout
    {
        const string UiNamespace = "DevExpress.XtraReports.UI.";

        public static void Load(XtraReport report, Stream stream)
        {
            if (stream.CanSeek) stream.Position = 0;
            var root = XElement.Load(stream);
            report.Bands.Clear();
            report.Parameters.Clear();
            var refs = new List<Action<Dictionary<string, XRControl>>>();
            foreach (var a in root.Attributes())
            {
                if (a.Name == "Margins")
                {
                    var m = a.Value.Split(',').Select(int.Parse).ToArray();
                    report.Margins = new Margins(m[0], m[1], m[2], m[3]);
                }
                else Set(report, a.Name.LocalName, a.Value, refs);
            }
            var ps = root.Element("Parameters");
            if (ps != null)
                foreach (var pe in ps.Elements("Parameter"))
                {
                    var p = new Parameter();
                    foreach (var a in pe.Attributes().Where(x => x.Name != "Value")) Set(p, a.Name.LocalName, a.Value, refs);
                    var value = (string)pe.Attribute("Value");
                    if (value != null) p.Value = Convert.ChangeType(value, ClrType(p.ParameterType), System.Globalization.CultureInfo.InvariantCulture);
                    report.Parameters.Add(p);
                }
            var byName = new Dictionary<string, XRControl>(StringComparer.OrdinalIgnoreCase);
            foreach (var be in root.Elements().Where(e => e.Name.LocalName.EndsWith("Band")))
            {
                var band = (Band)Activator.CreateInstance(typeof(Band).Assembly.GetType(UiNamespace + be.Name.LocalName, true));
                foreach (var a in be.Attributes()) Set(band, a.Name.LocalName, a.Value, refs);
                foreach (var ce in be.Elements())
                {
                    var control = LoadControl(ce, refs);
                    band.Controls.Add(control);
                    if (control.Name != null) byName[control.Name] = control;
                }
                report.Bands.Add(band);
            }
            foreach (var r in refs) r(byName);
        }

        static Type ClrType(ParameterType t)
        {
            switch (t)
            {
                case ParameterType.DateTime: return typeof(DateTime);
                case ParameterType.Int16: return typeof(short);
                case ParameterType.Int32: return typeof(int);
                case ParameterType.Int64: return typeof(long);
                case ParameterType.Float: return typeof(float);
                case ParameterType.Double: return typeof(double);
                case ParameterType.Decimal: return typeof(decimal);
                case ParameterType.Boolean: return typeof(bool);
                default: return typeof(string);
            }
        }

        static Type FindType(string name)
        {
            var t = Type.GetType(name, false);
            if (t != null) return t;
            var simple = name.Split(',')[0].Trim();
            t = AppDomain.CurrentDomain.GetAssemblies().Select(a => a.GetType(simple, false)).FirstOrDefault(x => x != null);
            if (t == null) throw new FormatException("Report control type '" + name + "' was not found.");
            return t;
        }

        static XRControl LoadControl(XElement ce, List<Action<Dictionary<string, XRControl>>> refs)
        {
            var type = ce.Name == "Control" ? FindType((string)ce.Attribute("Type")) : typeof(XRControl).Assembly.GetType(UiNamespace + ce.Name.LocalName, true);
            var control = (XRControl)Activator.CreateInstance(type);
            foreach (var a in ce.Attributes().Where(x => x.Name != "Type")) Set(control, a.Name.LocalName, a.Value, refs);
            foreach (var col in ce.Elements("Collection")) LoadCollection(control, col, refs);
            return control;
        }

        static void LoadCollection(object owner, XElement col, List<Action<Dictionary<string, XRControl>>> refs)
        {
            var prop = owner.GetType().GetProperty((string)col.Attribute("Property"));
            var list = (IList)prop.GetValue(owner, null);
            if (list == null) { list = (IList)Activator.CreateInstance(prop.PropertyType); prop.SetValue(owner, list, null); }
            var itemType = ItemType(prop.PropertyType);
            foreach (var ie in col.Elements("Item"))
            {
                var item = Activator.CreateInstance(itemType);
                foreach (var a in ie.Attributes()) Set(item, a.Name.LocalName, a.Value, refs);
                list.Add(item);
            }
        }

        static Type ItemType(Type listType)
        {
            return listType.GetProperties().First(p => p.Name == "Item" && p.GetIndexParameters().Select(x => x.ParameterType).SequenceEqual(new[] { typeof(int) })).PropertyType;
        }

        static void Set(object target, string name, string value, List<Action<Dictionary<string, XRControl>>> refs)
        {
            if (target is XRControl c)
                switch (name)
                {
                    case "Bounds":
                        var b = value.Split(',').Select(int.Parse).ToArray();
                        c.Location = new Point(b[0], b[1]);
                        c.Size = new Size(b[2], b[3]);
                        return;
                    case "Field": c.Field = value; return;
                    case "Format": c.Format = value; return;
                    case "Borders": c.Borders = (BorderSide)Enum.Parse(typeof(BorderSide), value); return;
                    case "TextAlignment": c.TextAlignment = (TextAlignment)Enum.Parse(typeof(TextAlignment), value); return;
                }
            var path = name.Split('.');
            for (int i = 0; i < path.Length - 1; i++) target = Property(target, path[i]).GetValue(target, null);
            var p = Property(target, path[path.Length - 1]);
            if (typeof(XRControl).IsAssignableFrom(p.PropertyType))
            {
                var owner = target;
                refs.Add(byName => p.SetValue(owner, byName[value], null));
            }
            else if (p.PropertyType == typeof(object)) p.SetValue(target, value, null);
            else p.SetValue(target, TypeDescriptor.GetConverter(p.PropertyType).ConvertFromInvariantString(value), null);
        }

        static PropertyInfo Property(object target, string name)
        {
            var p = target.GetType().GetProperty(name, BindingFlags.Public | BindingFlags.Instance);
            if (p == null) throw new FormatException("'" + target.GetType().Name + "' has no property '" + name + "'.");
            return p;
        }

        public static void Save(XtraReport report, Stream stream)
        {
            var m = report.Margins;
            var root = new XElement("XtraReport",
                Attr("Name", report.Name), Attr("ReportUnit", report.ReportUnit), Attr("PaperKind", report.PaperKind),
                Attr("Landscape", report.Landscape), Attr("Margins", m.Left + "," + m.Right + "," + m.Top + "," + m.Bottom),
                Attr("DataMember", report.DataMember));
            if (report.Parameters.Count > 0)
                root.Add(new XElement("Parameters", report.Parameters.Select(p => new XElement("Parameter",
                    Attr("Name", p.Name), Attr("ParameterType", p.ParameterType), Attr("Value", p.Value),
                    p.Visible ? null : Attr("Visible", false), Attr("Description", p.Description)))));
            foreach (var band in report.Bands)
            {
                var be = new XElement(band.GetType().Name, Attr("Name", band.Name), Attr("Height", band.Height), band.Visible ? null : Attr("Visible", false));
                foreach (var c in band.Controls) be.Add(SaveControl(c));
                root.Add(be);
            }
            root.Save(stream);
        }

        static XAttribute Attr(string name, object value)
        {
            if (value == null) return null;
            var text = value as string ?? TypeDescriptor.GetConverter(value.GetType()).ConvertToInvariantString(value);
            return new XAttribute(name, text);
        }

        static XElement SaveControl(XRControl c)
        {
            var t = c.GetType();
            bool own = t.Assembly == typeof(XRControl).Assembly;
            var e = new XElement(own ? t.Name : "Control", own ? null : Attr("Type", t.FullName + ", " + t.Assembly.GetName().Name),
                Attr("Name", c.Name), Attr("Bounds", c.Location.X + "," + c.Location.Y + "," + c.Width + "," + c.Height),
                string.IsNullOrEmpty(c.Text) || c.Field != null ? null : Attr("Text", c.Text), Attr("Field", c.Field), Attr("Format", c.Format),
                Attr("Tag", c.Tag as string), c.Visible ? null : Attr("Visible", false), c.HasOwnFont ? Attr("Font", c.Font) : null,
                c.ForeColor == Color.Black ? null : Attr("ForeColor", c.ForeColor), c.BackColor == Color.Transparent ? null : Attr("BackColor", c.BackColor),
                c.BorderColor == Color.Black ? null : Attr("BorderColor", c.BorderColor), c.Borders == BorderSide.None ? null : Attr("Borders", c.Borders),
                c.TextAlignment == TextAlignment.TopLeft ? null : Attr("TextAlignment", c.TextAlignment));
            if (c is XRChart chart)
            {
                e.Add(Attr("PaletteName", chart.PaletteName));
                e.Add(new XElement("Collection", Attr("Property", "Series"), chart.Series.Select(s => new XElement("Item",
                    Attr("Name", s.Name), Attr("ArgumentDataMember", s.ArgumentDataMember), Attr("ValueDataMembersSerializable", s.ValueDataMembersSerializable),
                    s.View.Color.IsEmpty ? null : Attr("View.Color", s.View.Color)))));
            }
            if (!own) SaveProperties(e, c, true);
            return e;
        }

        /// <summary>
        /// The public read-write properties that the project's own control class declares, where they
        /// differ from a new instance's: text values, control references by name, lists as Collection.
        /// </summary>
        static void SaveProperties(XElement e, object o, bool declaredOutside)
        {
            var fresh = Activator.CreateInstance(o.GetType());
            foreach (var p in o.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance))
            {
                if (p.GetIndexParameters().Length > 0 || (declaredOutside && p.DeclaringType.Assembly == typeof(XRControl).Assembly)) continue;
                var browsable = p.GetCustomAttribute<BrowsableAttribute>();
                if (browsable != null && !browsable.Browsable) continue;
                var v = p.GetValue(o, null);
                if (v is IList list && !(v is string))
                {
                    if (list.Count == 0) continue;
                    var col = new XElement("Collection", Attr("Property", p.Name));
                    foreach (var item in list) { var ie = new XElement("Item"); SaveProperties(ie, item, false); col.Add(ie); }
                    e.Add(col);
                    continue;
                }
                if (!p.CanWrite || v == null || Equals(v, p.GetValue(fresh, null))) continue;
                if (v is XRControl rc) e.Add(Attr(p.Name, rc.Name));
                else
                {
                    var conv = TypeDescriptor.GetConverter(p.PropertyType);
                    if (conv.CanConvertTo(typeof(string)) && conv.CanConvertFrom(typeof(string))) e.Add(new XAttribute(p.Name, conv.ConvertToInvariantString(v)));
                }
            }
        }
    }
}
