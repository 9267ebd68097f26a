#!/usr/bin/python3
# Stand-in for the Windows drive C:\ (FUSE, Debian's python3-fusepy): usage drive.py FOLDER MOUNT.
# A program whose working folder is MOUNT reaches FOLDER through its Windows paths: each name is
# split on '\' as well as '/', each part is found case-insensitively (c:\ms = C:\Ms) and missing
# parents are created on mkdir and create.
import os, sys
from fusepy import FUSE, Operations


class Drive(Operations):
    def __init__(self, root):
        self.root = root

    def real(self, path, parents=False):
        atual = self.root
        partes = [p for p in path.replace('\\', '/').split('/') if p]
        for i, parte in enumerate(partes):
            nomes = os.listdir(atual) if os.path.isdir(atual) else []
            atual = os.path.join(atual, next((n for n in nomes if n.lower() == parte.lower()), parte))
            if parents and i < len(partes) - 1 and not os.path.isdir(atual):
                os.mkdir(atual)
        return atual

    def getattr(self, path, fh=None):
        st = os.lstat(self.real(path))
        return {k: getattr(st, k) for k in ('st_mode', 'st_size', 'st_uid', 'st_gid', 'st_nlink', 'st_atime', 'st_mtime', 'st_ctime')}

    def readdir(self, path, fh):
        return ['.', '..'] + os.listdir(self.real(path))

    def mkdir(self, path, mode):
        os.mkdir(self.real(path, True), mode)

    def create(self, path, mode, fi=None):
        return os.open(self.real(path, True), os.O_RDWR | os.O_CREAT, mode)

    def open(self, path, flags):
        return os.open(self.real(path), flags)

    def read(self, path, size, offset, fh):
        return os.pread(fh, size, offset)

    def write(self, path, data, offset, fh):
        return os.pwrite(fh, data, offset)

    def truncate(self, path, length, fh=None):
        os.truncate(self.real(path), length)

    def release(self, path, fh):
        os.close(fh)

    def fsync(self, path, datasync, fh):
        os.fsync(fh)

    def unlink(self, path):
        os.unlink(self.real(path))

    def rmdir(self, path):
        os.rmdir(self.real(path))

    def rename(self, old, new):
        os.rename(self.real(old), self.real(new, True))

    def chmod(self, path, mode):
        os.chmod(self.real(path), mode)

    def chown(self, path, uid, gid):
        pass

    def utimens(self, path, times=None):
        os.utime(self.real(path), times)


if __name__ == '__main__':
    FUSE(Drive(os.path.abspath(sys.argv[1])), sys.argv[2], foreground=True, nothreads=True, attr_timeout=0, entry_timeout=0, negative_timeout=0)
