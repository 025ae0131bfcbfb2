#!/usr/bin/env python3
"""Writes the blank placeholder assets listed in tools/placeholders.txt.

The real art and sounds are not part of the project; the program only needs a file per name
(src/ImageLoader.vb loads every image/*.png, src/SoundLoader.vb every sound/*.ogg and *.wav, both beside the exe).

Lines of placeholders.txt ('#' starts a comment):
    image <name> <width> <height> [RRGGBBAA]   blank PNG, one colour (default 00000000, transparent)
    sound <name> <ogg|wav>                      silence; .ogg is looped as music, .wav is an effect

PNG and WAV need only the standard library. Ogg Vorbis is made by oggenc (Debian: vorbis-tools)
from a silent WAV. Output is deterministic, so re-running changes no file.
Usage: python3 tools/placeholders.py [--list FILE] [--out SRC_DIR]
"""
import argparse
import io
import os
import shutil
import struct
import subprocess
import sys
import tempfile
import wave
import zlib

HERE = os.path.dirname(os.path.abspath(__file__))
WAV_RATE = 8000          # Hz, mono, 16 bit
WAV_SECONDS = 0.25
OGG_RATE = 22050
OGG_SECONDS = 0.5


def png_bytes(width, height, rgba):
    """One-colour RGBA PNG (filter 0 on every row, which deflate packs best for one colour)."""
    def chunk(kind, data):
        return (struct.pack(">I", len(data)) + kind + data
                + struct.pack(">I", zlib.crc32(kind + data) & 0xFFFFFFFF))
    raw = (b"\x00" + rgba * width) * height
    ihdr = struct.pack(">IIBBBBB", width, height, 8, 6, 0, 0, 0)
    return (b"\x89PNG\r\n\x1a\n" + chunk(b"IHDR", ihdr)
            + chunk(b"IDAT", zlib.compress(raw, 9)) + chunk(b"IEND", b""))


def write_wav(target, rate, seconds):
    with wave.open(target, "wb") as w:
        w.setnchannels(1)
        w.setsampwidth(2)
        w.setframerate(rate)
        w.writeframes(b"\x00\x00" * int(rate * seconds))


def ogg_bytes():
    oggenc = shutil.which("oggenc")
    if oggenc is None:
        sys.exit("oggenc not found: apt-get install -y vorbis-tools")
    with tempfile.TemporaryDirectory() as tmp:
        src = os.path.join(tmp, "silence.wav")
        write_wav(src, OGG_RATE, OGG_SECONDS)
        out = os.path.join(tmp, "out.ogg")
        # A fixed stream serial keeps the output the same on every run.
        subprocess.run([oggenc, "-Q", "-q", "-1", "--serial", "1", "-o", out, src], check=True)
        with open(out, "rb") as f:
            return f.read()


def replace_if_changed(path, data):
    if os.path.exists(path):
        with open(path, "rb") as f:
            if f.read() == data:
                return False
    with open(path, "wb") as f:
        f.write(data)
    return True


def parse(list_path):
    entries = []
    with open(list_path, encoding="utf-8") as f:
        for number, raw in enumerate(f, 1):
            line = raw.split("#", 1)[0].strip()
            if not line:
                continue
            parts = line.split()
            where = f"{list_path}:{number}"
            if parts[0] == "image" and len(parts) in (4, 5):
                fill = parts[4] if len(parts) == 5 else "00000000"
                if len(fill) != 8:
                    sys.exit(f"{where}: colour must be RRGGBBAA")
                entries.append(("image", parts[1], int(parts[2]), int(parts[3]), bytes.fromhex(fill)))
            elif parts[0] == "sound" and len(parts) == 3 and parts[2] in ("ogg", "wav"):
                entries.append(("sound", parts[1], parts[2]))
            else:
                sys.exit(f"{where}: cannot read '{line}'")
    return entries


def main():
    ap = argparse.ArgumentParser(description=__doc__.splitlines()[0])
    ap.add_argument("--list", default=os.path.join(HERE, "placeholders.txt"))
    ap.add_argument("--out", default=os.path.join(HERE, "..", "src"))
    args = ap.parse_args()
    image_dir = os.path.join(args.out, "image")
    sound_dir = os.path.join(args.out, "sound")
    os.makedirs(image_dir, exist_ok=True)
    os.makedirs(sound_dir, exist_ok=True)

    wanted, written, seen = set(), 0, set()
    for entry in parse(args.list):
        kind, name = entry[0], entry[1]
        if (kind, name) in seen:
            sys.exit(f"{kind} {name} is listed twice")
        seen.add((kind, name))
        if kind == "image":
            _, _, width, height, rgba = entry
            path = os.path.join(image_dir, name + ".png")
            written += replace_if_changed(path, png_bytes(width, height, rgba))
        else:
            ext = entry[2]
            path = os.path.join(sound_dir, name + "." + ext)
            if ext == "wav":
                buffer = io.BytesIO()
                write_wav(buffer, WAV_RATE, WAV_SECONDS)
                written += replace_if_changed(path, buffer.getvalue())
            else:
                written += replace_if_changed(path, ogg_bytes())
        wanted.add(os.path.abspath(path))

    extra = [p for d in (image_dir, sound_dir) for p in (os.path.join(d, n) for n in os.listdir(d))
             if os.path.abspath(p) not in wanted]
    for p in sorted(extra):
        print("not in the list (left alone):", os.path.relpath(p, args.out))
    total = sum(os.path.getsize(p) for p in wanted)
    print(f"{len(wanted)} files ({written} written), {total} bytes")


if __name__ == "__main__":
    main()
