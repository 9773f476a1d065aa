/*
 * A mutable, serializable 2D point whose coordinate setters raise both PropertyChanged and a
 * per-coordinate xChanged or yChanged event. RotateSystem, TranslateOrigin, Scale and Clone each
 * return a new Point and leave this one unchanged. Equals treats points within
 * GeometricParameters.ZeroDist on each axis as equal.
 */
using System;
using System.ComponentModel;

namespace Geometry
{
    [Serializable]
    public partial class Point : INotifyPropertyChanged
    {
        private double _x = 0;
        public double x
        {
            get { return _x; }
            set { _x = value; NotifyPropertyChanged("x"); xChanged?.Invoke(this, EventArgs.Empty); }
        }
        private double _y = 0;
        public double y
        {
            get { return _y; }
            set { _y = value; NotifyPropertyChanged("y"); yChanged?.Invoke(this, EventArgs.Empty); }
        }

        /// <summary>
        /// The attribute targets the event's backing field, so subscribed handlers are left out of
        /// serialization.
        /// </summary>
        [field: NonSerialized]
        public event PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Mono's data binding listens to these rather than to PropertyChanged.
        /// </summary>
        [field: NonSerialized]
        public event EventHandler xChanged, yChanged;
        private void NotifyPropertyChanged(String info)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(info));
            }
        }

        public Point() { }
        public Point(double _x, double _y)
        {
            x = _x;
            y = _y;            
        }

        /// <summary>
        /// Rotates the axes by the angle rather than the point itself: (1, 0) with an angle of π/2
        /// gives about (0, -1).
        /// </summary>
        public Point RotateSystem(double angleInRad) {
            double sinAng = Math.Sin(angleInRad);
            double cosAng = Math.Cos(angleInRad);
            double _x = x * cosAng + y * sinAng;
            double _y = -x * sinAng + y * cosAng;
            return new Point {
                x = _x,
                y = _y
            };
        }

        /// <summary>
        /// Gives coordinates relative to the new origin (_x, _y): (5, 3) with origin (2, 1) gives
        /// (3, 2).
        /// </summary>
        public Point TranslateOrigin(double _x, double _y) {
            return new Point(x - _x, y - _y);
        }

        /// <summary>
        /// Both coordinates multiplied by factor, as for a change of length unit: (0.3, 0.5) by
        /// 100 gives (30, 50).
        /// </summary>
        public Point Scale(double factor) {
            return new Point(x * factor, y * factor);
        }


        public override bool Equals(object obj) {
            if (obj == null) return false;
            // Comparing exact types means an instance of a derived type never equals a Point.
            if (obj.GetType() == typeof(Point)) {
                Point p = (Point)obj;
                return (Math.Abs(p.x - x) < GeometricParameters.ZeroDist) && (Math.Abs(p.y - y) < GeometricParameters.ZeroDist);
            }
            return false;
        }

        public Point Clone() {
            return new Point(x, y);
        }
        
    }
}
