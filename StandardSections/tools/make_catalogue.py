#!/usr/bin/env python3
"""Writes ../src/Euro.Pro, the steel-section catalogue read by PROLoader.Load()
(Standard_ProfilesLibrary.vb).

Layout (little-endian, chars one byte each):
  header: 40 chars title, single version (7), single units (3 = mm), single count, 68 chars
  record: 40 chars (label in the first 36, type code in chars 37-38), then 20 singles:
          D|HT|OD, BF|B, TF, TW|T|TDES, KDES, A, J, IX, IY, ASY, ASX, ZX, ZY, X, Y, -, DIS, -, -, -
Lengths are in mm; A in mm2, J/IX/IY in mm4, ZX/ZY in mm3 (Load keeps these as stored).
IX/ZX are about the horizontal axis, IY/ZY about the vertical axis; X and Y are the centroid's
distances from the left and bottom outer faces. KDES is the flange (or leg) thickness plus the
root radius. Dimensions are the nominal ones of common European hot-rolled and hollow sections.

Run: python3 make_catalogue.py
"""
import math
import os
import struct

PI = math.pi


def props(rects, fillets):
    """rects: (x0, y0, x1, y1); fillets: (area, cx, cy) root fillets as point areas."""
    A = sum((x1 - x0) * (y1 - y0) for x0, y0, x1, y1 in rects) + sum(f[0] for f in fillets)
    Sx = sum((x1 - x0) * (y1 - y0) * (y0 + y1) / 2 for x0, y0, x1, y1 in rects) + sum(a * cy for a, cx, cy in fillets)
    Sy = sum((x1 - x0) * (y1 - y0) * (x0 + x1) / 2 for x0, y0, x1, y1 in rects) + sum(a * cx for a, cx, cy in fillets)
    xc, yc = Sy / A, Sx / A
    Ix = Iy = 0.0
    for x0, y0, x1, y1 in rects:
        b, h = x1 - x0, y1 - y0
        Ix += b * h ** 3 / 12 + b * h * ((y0 + y1) / 2 - yc) ** 2
        Iy += h * b ** 3 / 12 + b * h * ((x0 + x1) / 2 - xc) ** 2
    for a, cx, cy in fillets:
        Ix += a * (cy - yc) ** 2
        Iy += a * (cx - xc) ** 2
    return A, xc, yc, Ix, Iy


def fillet(r, cx, cy, sx, sy):
    """Root fillet of radius r in the corner (cx, cy); sx, sy point into the fillet."""
    a = (1 - PI / 4) * r * r
    d = 0.2234 * r
    return (a, cx + sx * d, cy + sy * d)


def record(label, code, D, B, TF, TW, KDES, A, J, IX, IY, ASY, ASX, ZX, ZY, X, Y, DIS=0.0):
    text = label.ljust(36)[:36] + code.ljust(4)[:4]
    vals = [D, B, TF, TW, KDES, A, J, IX, IY, ASY, ASX, ZX, ZY, X, Y, 0.0, DIS, 0.0, 0.0, 0.0]
    return text.encode('ascii') + struct.pack('<20f', *vals)


def i_section(label, h, b, tw, tf, r):
    xw = (b - tw) / 2
    rects = [(0, 0, b, tf), (0, h - tf, b, h), (xw, tf, xw + tw, h - tf)]
    fl = [fillet(r, xw, tf, -1, 1), fillet(r, xw + tw, tf, 1, 1),
          fillet(r, xw, h - tf, -1, -1), fillet(r, xw + tw, h - tf, 1, -1)]
    A, xc, yc, Ix, Iy = props(rects, fl)
    J = (2 * b * tf ** 3 + (h - 2 * tf) * tw ** 3) / 3
    return record(label, 'I', h, b, tf, tw, tf + r, A, J, Ix, Iy, h * tw, 2 * b * tf * 5 / 6,
                  Ix / (h / 2), Iy / (b / 2), xc, yc)


def channel(label, h, b, tw, tf, r):
    rects = [(0, 0, b, tf), (0, h - tf, b, h), (0, tf, tw, h - tf)]
    fl = [fillet(r, tw, tf, 1, 1), fillet(r, tw, h - tf, 1, -1)]
    A, xc, yc, Ix, Iy = props(rects, fl)
    J = (2 * b * tf ** 3 + (h - 2 * tf) * tw ** 3) / 3
    return record(label, 'C', h, b, tf, tw, tf + r, A, J, Ix, Iy, h * tw, 2 * b * tf * 5 / 6,
                  Ix / (h / 2), Iy / max(xc, b - xc), xc, yc)


def tee(label, h, b, t, r):
    # flange on top, stem down the middle; tw = tf = t (equal-thickness rolled tee)
    xw = (b - t) / 2
    rects = [(0, h - t, b, h), (xw, 0, xw + t, h - t)]
    fl = [fillet(r, xw, h - t, -1, -1), fillet(r, xw + t, h - t, 1, -1)]
    A, xc, yc, Ix, Iy = props(rects, fl)
    J = (b * t ** 3 + (h - t) * t ** 3) / 3
    return record(label, 'T', h, b, t, t, t + r, A, J, Ix, Iy, h * t, b * t * 5 / 6,
                  Ix / max(yc, h - yc), Iy / (b / 2), xc, yc)


def angle(label, d, b, t, r):
    # vertical leg d, horizontal leg b, heel at the origin
    rects = [(0, 0, b, t), (0, t, t, d)]
    fl = [fillet(r, t, t, 1, 1)]
    A, xc, yc, Ix, Iy = props(rects, fl)
    J = (d + b - t) * t ** 3 / 3
    return record(label, 'L', d, b, 0.0, t, t + r, A, J, Ix, Iy, d * t, b * t,
                  Ix / max(yc, d - yc), Iy / max(xc, b - xc), xc, yc)


def box(label, h, b, t):
    rects = [(0, 0, b, t), (0, h - t, b, h), (0, t, t, h - t), (b - t, t, b, h - t)]
    A, xc, yc, Ix, Iy = props(rects, [])
    hm, bm = h - t, b - t
    J = 4 * (hm * bm) ** 2 * t / (2 * (hm + bm))
    return record(label, 'B', h, b, 0.0, t, 0.0, A, J, Ix, Iy, 2 * h * t, 2 * b * t,
                  Ix / (h / 2), Iy / (b / 2), xc, yc)


def pipe(label, od, t):
    di = od - 2 * t
    A = PI / 4 * (od ** 2 - di ** 2)
    I = PI / 64 * (od ** 4 - di ** 4)
    return record(label, 'P', od, 0.0, 0.0, t, 0.0, A, 2 * I, I, I, A / 2, A / 2,
                  I / (od / 2), I / (od / 2), od / 2, od / 2)


SECTIONS = [
    i_section('IPE 100', 100, 55, 4.1, 5.7, 7),
    i_section('IPE 200', 200, 100, 5.6, 8.5, 12),
    i_section('IPE 300', 300, 150, 7.1, 10.7, 15),
    i_section('IPE 400', 400, 180, 8.6, 13.5, 21),
    i_section('HEA 200', 190, 200, 6.5, 10, 18),
    i_section('HEA 300', 290, 300, 8.5, 14, 27),
    i_section('HEB 200', 200, 200, 9, 15, 18),
    channel('UPN 100', 100, 50, 6, 8.5, 8.5),
    channel('UPN 200', 200, 75, 8.5, 11.5, 11.5),
    channel('UPN 300', 300, 100, 10, 16, 16),
    tee('T 50', 50, 50, 6, 6),
    tee('T 80', 80, 80, 9, 9),
    tee('T 100', 100, 100, 11, 11),
    angle('L 50x50x5', 50, 50, 5, 7),
    angle('L 100x100x10', 100, 100, 10, 12),
    angle('L 150x150x15', 150, 150, 15, 16),
    angle('L 100x50x8', 100, 50, 8, 8),
    box('TUBO 100x50x5', 100, 50, 5),
    box('TUBO 150x150x10', 150, 150, 10),
    box('TUBO 200x100x8', 200, 100, 8),
    pipe('TUBO-D 114.3x5', 114.3, 5),
    pipe('TUBO-D 168.3x8', 168.3, 8),
    pipe('TUBO-D 219.1x10', 219.1, 10),
]


def main():
    out = os.path.join(os.path.dirname(os.path.abspath(__file__)), '..', 'src', 'Euro.Pro')
    header = 'Steel sections'.ljust(40).encode('ascii')
    header += struct.pack('<3f', 7, 3, len(SECTIONS))
    header += ''.ljust(68).encode('ascii')
    with open(out, 'wb') as f:
        f.write(header)
        for rec in SECTIONS:
            f.write(rec)
    print('wrote', os.path.normpath(out), len(SECTIONS), 'sections')


if __name__ == '__main__':
    main()
