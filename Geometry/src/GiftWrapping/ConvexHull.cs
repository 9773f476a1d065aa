using System;
using System.Collections.Generic;
using System.Linq;
using Geometry;

namespace GiftWrapping
{
    public class Point_phi
    {
        public Point p;
        public double phi;
        public Point_phi(Point _p, double _phi)
        {
            // The given point is cloned, so later changes to the argument do not affect this
            // object.
            p = _p.Clone();
            phi = _phi;
        }
        public Point_phi(double _x, double _y, double _phi)
        {
            p = new Point(_x, _y);
            phi = _phi;
        }
        public Point_phi(double _x, double _y)
        {
            p = new Point(_x, _y);
            phi = 0;
        }
        public double x
        {
            get { return p.x; }
        }
        public double y
        {
            get { return p.y; }
        }
    }
    public class ConvexHull
    {
        // поля
        private Point_phi _left;            // крайняя левая точка
        private Point_phi _right;            // крайняя правая точка
        private List<Point_phi> _upper;      // верхние точки
        private List<Point_phi> _lower;      // нижние точки
        private List<Point_phi> _points;     // исходные точки

        public ConvexHull()
        {
            return;
        }

        // основной метод, который нужно вызывать
        public List<Point_phi> ConvexHullPoints(List<Point_phi> points)
        {
            if (points == null)
            {
                throw new ArgumentNullException("points");
            }
            if (points.Count < 3)
            {
                // Fewer than three points are returned as the same list, unsorted and without
                // copying.
                return points;
            }
            _points = points;
            // разбиение точек на верхние и нижние
            Partition();
            // построение выпуклой оболочки
            return BuildHull();
        }

        // разбиение точек на верхние и нижние
        private void Partition()
        {
            // сортировка по координате Х
            _points = _points.OrderBy(c => c.x).ToList();
            // нахождение крайних точек
            _left = _points.First();
            _right = _points.Last();
            // Remove drops the first element that equals by reference. If the list holds only one
            // distinct object at both ends, it is not removed twice.
            _points.Remove(_left);
            _points.Remove(_right);
            _upper = new List<Point_phi>();
            _lower = new List<Point_phi>();
            for (int i = 0; i < _points.Count; i++)
            {
                // A negative Direction puts the point in _upper. Points exactly on the left-right
                // line (Direction zero) go to _lower.
                if (Direction(_left, _right, _points[i]) < 0)
                {
                    _upper.Add(_points[i]);
                }
                else
                {
                    _lower.Add(_points[i]);
                }
            }
        }

        // ориентированная площадь треугольника
        private double Direction(Point_phi p0, Point_phi p1, Point_phi p2)
        {
            const double A = 1000;
            // Each coordinate difference is scaled by 1000 before multiplying, so the result is a
            // million times the plain cross product. Only its sign is read by callers.
            return ((p0.x - p1.x) * A) * ((p2.y - p1.y) * A) - ((p2.x - p1.x)*A * ((p0.y - p1.y)*A));
        }

        // построение нижней и верхней оболочек
        private List<Point_phi> BuildHull()
        {
            List<Point_phi> convexhull, halfhull;
            // строим нижнюю оболочку
            BuildHalfHull(_lower, out convexhull, 1);
            // строим верхнюю оболочку
            BuildHalfHull(_upper, out halfhull, -1);
            // The upper half runs left to right, so it is reversed to continue the outline from
            // _right back toward _left. Its first point, _right, already ends the lower half; its
            // last, _left, closes the outline, which the interaction charts draw as it is.
            halfhull.Reverse();
            halfhull.RemoveAt(0);
            // объединяем
            convexhull.AddRange(halfhull);
            return convexhull;
        }

        // построение выпуклой оболочки для половины точек
        private void BuildHalfHull(List<Point_phi> input, out List<Point_phi> output, int factor)
        {
            output = new List<Point_phi>();
            // Adding _right changes the caller's partition list. Every half then ends at _right
            // and starts at _left.
            input.Add(_right);
            output.Add(_left);
            while (input.Count != 0)
            {
                output.Add(input.First());
                input.Remove(input.First());
                while (output.Count >= 3)
                {
                    int count = output.Count - 1;
                    // The middle point of the last three is tested. With factor 1 a non-positive
                    // sign pops it. factor -1 flips the test for the upper half. Collinear middle
                    // points are dropped too.
                    if (factor * Direction(output[count - 2], output[count], output[count - 1])
                        <= 0)
                    {
                        output.RemoveAt(count - 1);
                    }
                    else break;
                }
            }
        }
    }
}
