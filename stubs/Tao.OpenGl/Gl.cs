// Stand-in for Tao.OpenGl's Gl class (the real renderer binding is not served by any registry).
// A renderer is not rebuilt here: this class keeps what it is sent, so a run can show what was drawn.
// Each glBegin..glEnd becomes a Primitive with its vertices in drawing coordinates (after the
// translate/rotate/scale of the current matrix) and the colour current at glBegin. Between
// glNewList and glEndList the calls are recorded into that list instead; glCallList replays them.
using System;
using System.Collections.Generic;

namespace Tao.OpenGl
{
    public static class Gl
    {
        public const int GL_POINTS = 0x0000, GL_LINES = 0x0001, GL_LINE_LOOP = 0x0002, GL_LINE_STRIP = 0x0003,
            GL_TRIANGLES = 0x0004, GL_POLYGON = 0x0009, GL_FRONT = 0x0404, GL_FRONT_AND_BACK = 0x0408,
            GL_POINT_SMOOTH = 0x0B10, GL_LINE_SMOOTH = 0x0B20, GL_LINE_STIPPLE = 0x0B24, GL_POLYGON_SMOOTH = 0x0B41,
            GL_ALPHA_TEST = 0x0BC0, GL_BLEND = 0x0BE2, GL_TEXTURE_2D = 0x0DE1, GL_LINE = 0x1B01, GL_FILL = 0x1B02,
            GL_COMPILE = 0x1300;

        public sealed class Primitive
        {
            public int Mode;
            public float[] Color;
            public float LineWidth;
            public bool Stippled;
            public int PolygonMode;
            public readonly List<double[]> Vertices = new List<double[]>();
            public readonly List<float[]> TexCoords = new List<float[]>();
        }

        /// <summary>What was drawn (not compiled) since the last Reset.</summary>
        public static readonly List<Primitive> Primitives = new List<Primitive>();
        /// <summary>The display lists by id, as recorded calls.</summary>
        public static readonly Dictionary<int, List<Action>> Lists = new Dictionary<int, List<Action>>();
        public static readonly HashSet<int> Enabled = new HashSet<int>();

        static List<Action> compiling;
        static Primitive open;
        static float[] color = { 1, 1, 1, 1 };
        static float lineWidth = 1;
        static int polygonMode = GL_LINE;
        // 2D affine matrix a, b, c, d, e, f: x' = a x + c y + e, y' = b x + d y + f.
        static double[] matrix = { 1, 0, 0, 1, 0, 0 };
        static readonly Stack<double[]> stack = new Stack<double[]>();

        public static void Reset()
        {
            Primitives.Clear(); Lists.Clear(); Enabled.Clear(); stack.Clear();
            compiling = null; open = null; color = new float[] { 1, 1, 1, 1 }; lineWidth = 1;
            polygonMode = GL_LINE; matrix = new double[] { 1, 0, 0, 1, 0, 0 };
        }

        static void Do(Action a) { if (compiling != null) compiling.Add(a); else a(); }

        static void Vertex(double x, double y, double z)
        {
            Do(() =>
            {
                if (open == null) return;
                var m = matrix;
                open.Vertices.Add(new[] { m[0] * x + m[2] * y + m[4], m[1] * x + m[3] * y + m[5], z });
            });
        }

        static void Multiply(double a, double b, double c, double d, double e, double f)
        {
            Do(() =>
            {
                var m = matrix;
                matrix = new[] { m[0] * a + m[2] * b, m[1] * a + m[3] * b, m[0] * c + m[2] * d, m[1] * c + m[3] * d,
                    m[0] * e + m[2] * f + m[4], m[1] * e + m[3] * f + m[5] };
            });
        }

        public static void glBegin(int mode) => Do(() => open = new Primitive
        {
            Mode = mode, Color = color, LineWidth = lineWidth, Stippled = Enabled.Contains(GL_LINE_STIPPLE), PolygonMode = polygonMode
        });
        public static void glEnd() => Do(() => { if (open != null) Primitives.Add(open); open = null; });
        public static void glVertex2f(float x, float y) => Vertex(x, y, 0);
        public static void glVertex2d(double x, double y) => Vertex(x, y, 0);
        public static void glVertex3f(float x, float y, float z) => Vertex(x, y, z);
        public static void glVertex3d(double x, double y, double z) => Vertex(x, y, z);
        public static void glTexCoord2f(float s, float t) => Do(() => open?.TexCoords.Add(new[] { s, t }));
        public static void glColor3f(float r, float g, float b) => glColor4f(r, g, b, 1);
        public static void glColor4f(float r, float g, float b, float a) => Do(() => color = new[] { r, g, b, a });
        public static void glLineWidth(float width) => Do(() => lineWidth = width);
        public static void glPointSize(float size) { }
        public static void glLineStipple(int factor, ushort pattern) { }
        public static void glPolygonMode(int face, int mode) => Do(() => polygonMode = mode);
        public static void glEnable(int cap) => Do(() => Enabled.Add(cap));
        public static void glDisable(int cap) => Do(() => Enabled.Remove(cap));
        public static void glBindTexture(int target, int texture) { }

        public static void glPushMatrix() => Do(() => stack.Push(matrix));
        public static void glPopMatrix() => Do(() => { if (stack.Count > 0) matrix = stack.Pop(); });
        public static void glTranslated(double x, double y, double z) => Multiply(1, 0, 0, 1, x, y);
        public static void glTranslatef(float x, float y, float z) => glTranslated(x, y, z);
        public static void glScalef(float x, float y, float z) => Multiply(x, 0, 0, y, 0, 0);
        public static void glRotatef(float angle, float x, float y, float z) => glRotated(angle, x, y, z);
        public static void glRotated(double angle, double x, double y, double z)
        {
            double r = angle * Math.PI / 180 * Math.Sign(z), c = Math.Cos(r), s = Math.Sin(r);
            Multiply(c, s, -s, c, 0, 0);
        }

        public static void glNewList(int list, int mode) { compiling = new List<Action>(); Lists[list] = compiling; }
        public static void glEndList() => compiling = null;
        public static void glDeleteLists(int list, int range)
        {
            for (int i = list; i < list + range; i++) Lists.Remove(i);
        }
        public static void glCallList(int list) => Do(() =>
        {
            if (Lists.TryGetValue(list, out var calls)) foreach (var call in calls.ToArray()) call();
        });
    }
}
