/*
 * Planar geometry on integer points whose coordinates are degrees scaled by 100000, as produced by
 * GetWGS84Pos and reversed by GetCoordinate. It offers a polygon containment test, nearest-point
 * searches from a point to a segment and to a polyline, an integer Euclidean distance, and an
 * eight-sector compass direction. FindPLineDist calls FindLineDist on each segment, which in turn
 * uses FindIntersectionPos and GetDistance. Distances come back in the same scaled units as the
 * points.
 */
using System;
using System.Drawing;

namespace Cydatro.AVLS.GHost.Utility.GIS
{
    public static class TGeometry
    {
        /// <summary>
        /// Scales by 100000 and truncates toward zero, keeping five decimals. For example, 121.5
        /// becomes 12150000.
        /// </summary>
        public static Point GetWGS84Pos(float fX, float fY)
        {
            return new Point((int)(fX * 100000), (int)(fY * 100000));
        }

        /// <summary>
        /// Reverses GetWGS84Pos within float rounding: 12150000 gives about 121.5.
        /// </summary>
        public static PointF GetCoordinate(int PX, int PY)
        {
            return new PointF((float)PX * 0.00001f, (float)PY * 0.00001f);
        }

        /// <summary>
        /// Segments run from pPos[i] to pPos[i+1] and none joins the last point back to the first,
        /// so the ring closes only if the last point repeats the first. A point equal to a checked
        /// vertex counts as inside. Otherwise the test counts edge crossings along pos.Y and along
        /// pos.X in eight counters, and returns true when more than two of the counters are odd.
        /// </summary>
        public static bool IsPosInPolygon(ref Point pos, ref Point[] pPos)
        {
            int num = pPos.Length;
            int posSum = 0, negSum = 0, onPosSum = 0, onNegSum = 0;
            int posSeg = 0, negSeg = 0, onPosSeg = 0, onNegSeg = 0;
            double percent;
            int xPos;
            int yPos;
            // The last vertex is skipped; in a closed ring it equals the first.
            for (int i = 0; i < num - 1; i++)        //是否在頂點上
            {
                if (pos == pPos[i]) return true;
            }
            for (int i = 0; i < num - 1; i++)        //是否在多邊形內部
            {
                //是否在xpos連線上外或內
                if (pPos[i].Y <= pos.Y && pPos[i + 1].Y > pos.Y || pPos[i + 1].Y <= pos.Y && pPos[i].Y > pos.Y)
                {
                    // percent is the fraction of the edge at pos.Y. For edge (0,0)-(10,10) and pos
                    // (3,5): percent is 0.5 and xPos is 5, so 3<5 adds to posSum and 3>-5 adds to
                    // negSum.
                    percent = ((double)(pos.Y - pPos[i].Y)) / (pPos[i + 1].Y - pPos[i].Y);
                    xPos = (int)(percent * (pPos[i + 1].X - pPos[i].X));
                    if (pos.X < pPos[i].X + xPos) posSum += 1;
                    if (pos.X > pPos[i].X - xPos) negSum += 1;
                    if (pos.X == pPos[i].X + xPos) onPosSum += 1;
                    if (pos.X == pPos[i].X - xPos) onNegSum += 1;
                }
                if (pPos[i].X <= pos.X && pPos[i + 1].X > pos.X || pPos[i].X > pos.X && pPos[i + 1].X <= pos.X)
                {
                    percent = ((double)(pos.X - pPos[i].X)) / (pPos[i + 1].X - pPos[i].X);
                    yPos = (int)(percent * (pPos[i + 1].Y - pPos[i].Y));
                    if (pos.Y < pPos[i].Y + yPos) posSeg += 1;
                    if (pos.Y > pPos[i].Y - yPos) negSeg += 1;
                    if (pos.Y == pPos[i].Y + yPos) onPosSeg += 1;
                    if (pos.Y == pPos[i].Y - yPos) onNegSeg += 1;
                }
            }

            //x,y方向是否在邊界上或邊界內
            int sum = posSum % 2;
            sum += negSum % 2;
            sum += onPosSum % 2;
            sum += onNegSum % 2;
            sum += posSeg % 2;
            sum += negSeg % 2;
            sum += onPosSeg % 2;
            sum += onNegSeg % 2;

            return sum > 2;
        }

        /// <summary>
        /// The closest segment wins; strict less-than keeps the first of equal distances. nIndex is
        /// the segment's start index when the foot lies on that segment, otherwise the index of the
        /// chosen endpoint. The search stops once a distance under 3 units is found. With fewer
        /// than two points it returns int.MaxValue, index 0 and an empty point.
        /// </summary>
        public static int FindPLineDist(ref Point pos, ref Point[] pPos, out Point posInter, out int nIndex)
        {
            int distVal = int.MaxValue;
            int dist = 0;
            bool bIn = false;
            Point posInterTmp = new Point();
            nIndex = 0;
            posInter = new Point();

            int num = pPos.Length;
            for (int i = 0; i < num - 1; i++)
            {
                dist = FindLineDist(ref pos, ref pPos[i], ref pPos[i + 1], out posInterTmp, out bIn);
                if (dist < distVal)
                {
                    distVal = dist;
                    posInter = posInterTmp;
                    if (bIn)
                    {
                        nIndex = i;
                    }
                    else
                    {
                        nIndex = posInterTmp == pPos[i] ? i : i + 1;
                    }

                    if (distVal < 3) break;
                }
            }
            return distVal;
        }

        /// <summary>
        /// When the perpendicular foot falls on the segment, this returns the distance to that
        /// foot. Otherwise it returns the distance to the nearer endpoint, and a tie goes to
        /// posEnd.
        /// </summary>
        public static int FindLineDist(ref Point pos, ref Point posStart, ref Point posEnd, out Point posInter, out bool bIn)
        {
            Point posIntersect;
            if (FindIntersectionPos(ref pos, ref posStart, ref posEnd, out posIntersect))
            {
                bIn = true;
                posInter = posIntersect;
                return GetDistance(ref pos, ref posIntersect);
            }
            else
            {
                bIn = false;
                int dist1 = GetDistance(ref pos, ref posStart);
                int dist2 = GetDistance(ref pos, ref posEnd);
                if (dist1 < dist2)
                {
                    posInter = posStart;
                    return dist1;
                }
                else
                {
                    posInter = posEnd;
                    return dist2;
                }
            }
        }

        /// <summary>
        /// Writes the segment's line as base11·x + base12·y = -1 and a, b, c as the perpendicular
        /// through pos, then applies Cramer's rule. For start (0,10), end (10,10) and pos (3,4),
        /// the foot is (3,10). The sides at the endpoints are +0.3 and -0.7, which differ, so the
        /// result is true. A zero side also counts as on the segment. A degenerate segment returns
        /// false, so FindLineDist falls back to an endpoint.
        /// </summary>
        public static bool FindIntersectionPos(ref Point pos, ref Point posStart, ref Point posEnd, out Point posIntersect)
        {
            posIntersect = new Point();
            if (posStart == posEnd) return false;

            double base1 = (double)posStart.X * posEnd.Y - (double)posEnd.X * posStart.Y;
            double base11 = (posStart.Y - posEnd.Y) / base1;
            double base12 = (posEnd.X - posStart.X) / base1;                //base12和a相等
            double a = base12;
            double b = -base11;
            double c = base11 * pos.Y - base12 * pos.X;

            //判斷與直線垂直交會點
            base1 = base11 * b - a * base12;
            posIntersect.X = (int)((base12 * c - b * 1) / base1);
            posIntersect.Y = (int)((a * 1 - base11 * c) / base1);

            //判斷是否交點在線段上
            double posSide1 = a * posStart.X + b * posStart.Y + c;
            double posSide2 = a * posEnd.X + b * posEnd.Y + c;
            int Side1 = posSide1 > 0 ? 1 : posSide1 < 0 ? -1 : 0;
            int Side2 = posSide2 > 0 ? 1 : posSide2 < 0 ? -1 : 0;
            if (Side1 == 0 || Side2 == 0) return true;
            return Side1 == Side2 ? false : true;
        }

        /// <summary>
        /// The result is truncated: (0,0)-(3,4) gives 5, and (0,0)-(1,1) gives 1.
        /// </summary>
        public static int GetDistance(ref Point posStart, ref Point posEnd)
        {
            double x_dist = posStart.X - posEnd.X;
            double y_dist = posStart.Y - posEnd.Y;
            double dist = x_dist * x_dist + y_dist * y_dist;
            return (int)Math.Sqrt(dist);
        }

        /// <summary>
        /// Returns the direction from Target toward Center, taking +Y as N and +X as E. For
        /// example, Center (10,10) and Target (0,0) give atan(1)=45°, and floor(67.5/45)=1, which
        /// is NE.
        /// </summary>
        public static EAngleType GetAngleType(ref Point Center, ref Point Target)
        {
            double theta;

            if(Center.Y - Target.Y == 0)
            {
                // When dy is zero, theta is 90 for dx>0 (E) and 270 for dx<0 (W). If the two
                // points coincide, the integer division throws DivideByZeroException.
                theta = (360 + 90 * (Center.X - Target.X) / Math.Abs(Center.X - Target.X)) % 360;
            }
            else
            {
                // The operands are ints, so one is cast to double to keep the fraction of the
                // division inside Atan.
                theta = 180 / Math.PI * Math.Atan((double)(Center.X - Target.X) / (Center.Y - Target.Y));
                if (Center.Y - Target.Y > 0) theta = (360 + theta) % 360;
                else theta = 180 + theta;
            }

            // Math.Floor picks the sector after the half-sector shift. Index 8 wraps to 0 so values
            // near 360° come back to N.
            theta = Math.Floor((theta + 22.5) / 45);
            if (theta > 7) theta = 0;

            return (EAngleType)theta;
        }

        /// <summary>
        /// The members follow the 45° sectors clockwise from N, so each member's value is its
        /// sector index.
        /// </summary>
        public enum EAngleType { N, NE, E, SE, S, SW, W, NW };
    }
}
