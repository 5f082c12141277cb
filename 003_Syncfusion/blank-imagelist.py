"""Prints the base64 resx value (a serialized ImageListStreamer) of an image list of N blank 16x16 images:
the placeholders of the forms' image lists, whose originals are not in the checkout.  Usage: python3 blank-imagelist.py N"""
import base64, struct, sys

def rle(data):
    out = bytearray(); i = 0
    while i < len(data):
        b = data[i]; n = 1
        while i + n < len(data) and data[i + n] == b and n < 255: n += 1
        out += bytes((n, b)); i += n
    return bytes(out)

def imagelist_data(count, cx=16, cy=16, cols=4):
    w, h = cx * cols, cy * ((count + cols - 1) // cols)
    stride = (w * 3 + 3) & ~3
    pixels = b'\xff' * (stride * h)
    info = struct.pack('<IiiHHIIiiII', 40, w, h, 1, 24, 0, len(pixels), 0, 0, 0, 0)
    bmp = b'BM' + struct.pack('<IHHI', 14 + 40, 0, 0, 14 + 40) + info + pixels   # bfSize holds the headers' size, as ImageList writes it
    head = struct.pack('<HHHHHHHIH4h', 0x4c49, 0x101, count, count, 4, cx, cy, 0xffffffff, 0, -1, -1, -1, -1)
    return b'MSFt' + rle(head + bmp)

def lps(s):
    b = s.encode(); n = len(b); out = bytearray()
    while True:
        if n < 0x80: out.append(n); break
        out.append((n & 0x7f) | 0x80); n >>= 7
    return bytes(out) + b

def binary_formatter(data):
    lib = 'System.Windows.Forms, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089'
    return (b'\x00' + struct.pack('<iiii', 1, -1, 1, 0)
            + b'\x0c' + struct.pack('<i', 2) + lps(lib)
            + b'\x05' + struct.pack('<i', 1) + lps('System.Windows.Forms.ImageListStreamer') + struct.pack('<i', 1) + lps('Data')
            + b'\x07' + b'\x02' + struct.pack('<i', 2)
            + b'\x09' + struct.pack('<i', 3)
            + b'\x0f' + struct.pack('<iiB', 3, len(data), 2) + data
            + b'\x0b')

print(base64.b64encode(binary_formatter(imagelist_data(int(sys.argv[1])))).decode())
