#!/usr/bin/env python3
"""Stand-in for a serial device (barcode scanner, range finder): writes scans into a pseudo-terminal.

  device.py --shim          builds ptymodem.so (if needed) and prints its path; run the program that
                            opens the port with LD_PRELOAD=<that path> (Mono cannot open a pty otherwise).
  device.py [--eol S] [--link PATH]
                            opens a pty, prints the port name (the pty path, or PATH made a link to it),
                            then writes each line read from stdin to the device as one scan followed by
                            S (default CR LF; "\\r" and "\\n" are understood). Ends at end of input.
"""
import argparse, os, pty, subprocess, sys, time, tty

here = os.path.dirname(os.path.abspath(__file__))


def shim():
    src = os.path.join(here, "ptymodem.c")
    so = os.path.join(here, "..", "..", "out", "ptymodem.so")
    so = os.path.normpath(so)
    if not os.path.exists(so) or os.path.getmtime(so) < os.path.getmtime(src):
        os.makedirs(os.path.dirname(so), exist_ok=True)
        subprocess.check_call(["cc", "-shared", "-fPIC", "-O2", "-o", so, src, "-ldl"])
    print(so)


def main():
    ap = argparse.ArgumentParser()
    ap.add_argument("--shim", action="store_true")
    ap.add_argument("--eol", default="\\r\\n")
    ap.add_argument("--link")
    a = ap.parse_args()
    if a.shim:
        return shim()
    eol = a.eol.replace("\\r", "\r").replace("\\n", "\n")
    master, slave = pty.openpty()
    tty.setraw(slave)
    name = os.ttyname(slave)
    if a.link:
        if os.path.lexists(a.link):
            os.remove(a.link)
        os.symlink(name, a.link)
        name = a.link
    print(name, flush=True)
    for line in sys.stdin:
        os.write(master, (line.rstrip("\r\n") + eol).encode("ascii"))
    time.sleep(2)
    if a.link:
        os.remove(a.link)


if __name__ == "__main__":
    main()
