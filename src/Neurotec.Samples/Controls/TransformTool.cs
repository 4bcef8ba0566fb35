/*
 * Lets the mouse move, resize or rotate the active selection in an ObjectSelectionBox, and lets a
 * click choose which selection is active. Activate supplies the selection set, and until it does
 * every mouse handler returns at once. OnMouseDown hit-tests the active selection to choose the
 * transformation, then records the start point, the selection's center and, for rotation, the
 * starting angle. OnMouseMove with the left button applies that transformation in small steps,
 * updating those fields after each step; without the button it only sets the cursor. OnMouseUp
 * treats a press with fewer than two applied steps as a click.
 */
using System;
using System.IO;
using System.Drawing;
using System.Windows.Forms;

namespace Neurotec.Samples.Controls
{
    public class TransformTool : Tool
    {
        #region private fields

        private readonly Cursor _rotateCursor;
        private readonly Cursor _moveCursor;

        private ObjectSelections _objectSelections;
        /// <summary>
        /// Chosen on mouse down, then read by every drag step and by mouse up.
        /// </summary>
        private Transformation _transformation;
        /// <summary>
        /// Pointer position at the previous step; Move translates by the difference from it, and
        /// Size divides by its distance from the center.
        /// </summary>
        private Point _startPosition;
        private PointF _center;
        /// <summary>
        /// Angle in radians from the center to the pointer at the previous step, so each step
        /// rotates only by the change since then.
        /// </summary>
        private double _cursorAngle;

        /// <summary>
        /// Transformation steps applied since the last mouse down.
        /// </summary>
        private Int32 _changeCounter;

        #endregion

        #region Construction

        public TransformTool(ObjectSelectionBox objectSelectionBox)
            : base(objectSelectionBox)
        {
            _changeCounter = 0;

            _rotateCursor = new Cursor(new MemoryStream(Properties.Resources.Rotate, false));
            _moveCursor = new Cursor(new MemoryStream(Properties.Resources.Size, false));
        }

        #endregion

        public override void Activate(ObjectSelections selections)
        {
            _objectSelections = selections;
        }

        private static double Distance(double x, double y)
        {
            return Math.Sqrt(x * x + y * y);
        }

        public override String ToString()
        {
            return "Transform Tool";
        }

        /// <summary>
        /// Returns None only when there is no selection set or no active selection. Otherwise a
        /// point near a handle means Size, a point inside the selection means Move, and any other
        /// point means Rotate.
        /// </summary>
        private Transformation GetTransformAtPoint(Point point, out Int32 transformPointIndex)
        {
            transformPointIndex = 0;

            if (_objectSelections == null)
            {
                return Transformation.None;
            }

            ObjectSelection selection = _objectSelections.Active;

            if (selection == null)
            {
                return Transformation.None;
            }

            PointF[] points = selection.GetTransformPoints();
            for (Int32 i = 0; i < points.Length; i++)
            {
                // A handle counts when the point is under 5 pixels away on both axes: a handle at
                // (100,100) matches (104,97) but not (105,100). The first matching handle wins.
                if (Math.Abs(points[i].X - point.X) < 5 && Math.Abs(points[i].Y - point.Y) < 5)
                {
                    transformPointIndex = i;
                    return Transformation.Size;
                }
            }

            if (selection.HitTest(point))
            {
                return Transformation.Move;
            }

            return Transformation.Rotate;
        }

        public override void OnMouseDown(Control c, MouseEventArgs e)
        {
            if (_objectSelections == null) return;

            Int32 transformPointIndex;

            _transformation = GetTransformAtPoint(e.Location, out transformPointIndex);
            _changeCounter = 0;
            if (_transformation != Transformation.None)
            {
                ObjectSelection selection = _objectSelections.Active;

                _startPosition = e.Location;
                _center = selection.GetCenter();

                if (_transformation == Transformation.Rotate)
                {
                    // Atan2 takes y first and returns the angle from the center toward the press
                    // point.
                    _cursorAngle = Math.Atan2(_startPosition.Y - _center.Y, _startPosition.X - _center.X);
                }
            }
        }

        public override void OnMouseMove(Control c, MouseEventArgs e)
        {
            if (_objectSelections == null) return;

            if (e.Button == MouseButtons.Left)
            {
                Point point = e.Location;
                ObjectSelection selection = _objectSelections.Active;

                if (selection != null)
                {
                    switch (_transformation)
                    {
                        case Transformation.Move:
                            selection.Translate(point.X - _startPosition.X, point.Y - _startPosition.Y);
                            _startPosition = point;
                            _changeCounter++;
                            break;

                        case Transformation.Size:
                            // Moving the center to the origin, scaling and moving back makes the
                            // selection grow or shrink about its own center.
                            selection.Translate(-_center.X, -_center.Y);
                            // The ratio compares the pointer with its position at the previous
                            // step, so scales compound: with the center at the origin, going from
                            // distance 50 to 60 scales by 1.2.
                            Double scale = Distance(point.X - _center.X, point.Y - _center.Y) / Distance(_startPosition.X - _center.X, _startPosition.Y - _center.Y);
                            selection.Scale(scale);
                            selection.Translate(_center.X, _center.Y);
                            _changeCounter++;
                            break;

                        case Transformation.Rotate:
                            Double angle = Math.Atan2(point.Y - _center.Y, point.X - _center.X);
                            selection.Rotate(angle - _cursorAngle);

                            _cursorAngle = angle;
                            _changeCounter++;
                            break;
                    }
                }

                // Updated in every case, so each Size ratio is relative to the last move only.
                _startPosition = point;

                ObjectSelectionBox.Invalidate();
            }
            else
            {
                int transformPointIndex;

                Transformation transformation = GetTransformAtPoint(e.Location, out transformPointIndex);
                switch (transformation)
                {
                    case Transformation.Size:
                        ObjectSelectionBox.Cursor = Cursors.SizeAll;
                        break;
                    case Transformation.Rotate:
                        ObjectSelectionBox.Cursor = _rotateCursor;
                        break;
                    default:
                        ObjectSelectionBox.Cursor = _moveCursor;
                        break;
                }
            }
        }

        public override void OnMouseUp(Control c, MouseEventArgs e)
        {
            if (_objectSelections == null) return;

            // With no active region a click picks one.
            if (_transformation == Transformation.None && _objectSelections.Active != null)
                return;

            // A press with almost no dragging picks, among all selections hit at the point, the
            // one whose center is nearest. On equal distances the earlier selection is kept.
            if (_changeCounter < 2)
            {
                Double minDistance = Double.MaxValue;
                ObjectSelection selectedSelection = null;

                Point location = e.Location;

                foreach (ObjectSelection selection in _objectSelections)
                {
                    if (selection.HitTest(location))
                    {
                        PointF r = selection.GetCenter();
                        // The center is cast to whole pixels before the difference is taken, which
                        // drops its fractional part.
                        Size dist = new Size((Int32)r.X - location.X, (Int32)r.Y - location.Y);
                        // Squared distance is enough for comparing. A center at (10,20) and
                        // pointer at (7,16) give 9 + 16 = 25.
                        Double distToCenter = dist.Width * dist.Width + dist.Height * dist.Height;

                        if (distToCenter < minDistance)
                        {
                            selectedSelection = selection;
                            minDistance = distToCenter;
                        }
                    }
                }

                if (selectedSelection != null)
                {
                    _objectSelections.Active = selectedSelection;
                    ObjectSelectionBox.Invalidate();
                }
            }
        }
    }
}
