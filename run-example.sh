#!/usr/bin/env bash
# Builds and starts the example program under Mono, with Debian's ffmpeg and ffprobe in the
# folder that the library looks in when LibsPath is empty.
set -e
cd "$(dirname "$0")"
dotnet build 002_CSFFmpegExampleVB/src/CSFFmpegExampleVB.vbproj
out=002_CSFFmpegExampleVB/src/bin/Debug/net48
mkdir -p "$out/CSPlugins/FFmpeg/x64"
ln -sf /usr/bin/ffmpeg "$out/CSPlugins/FFmpeg/x64/ffmpeg.exe"
ln -sf /usr/bin/ffprobe "$out/CSPlugins/FFmpeg/x64/ffprobe.exe"
MONO_IOMAP=all exec mono "$out/CSFFmpegExampleVB.exe"
