# Part of the device stand-in: lets Mono open its virtual serial port. Source it: it exports
# MONO_CONFIG, naming a copy of /etc/mono/config with the mapping below added; nothing outside
# the project is changed.
# Mono's SerialPort.Open always sets DTR and RTS through MonoPosixHelper's set_signal, which fails
# on a pseudo-terminal ("Inappropriate ioctl for device": it has no modem lines). The mapping
# sends set_signal alone to libc's getpid, which succeeds and does nothing. Mono takes the first
# mapping in its list that names a target for all of a library's functions, and later elements
# come first, so the plain MonoPosixHelper mapping is repeated after the dllentry block.
mono_serial_dir="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)/bin"
mkdir -p "$mono_serial_dir"
sed '/<\/configuration>/d' /etc/mono/config > "$mono_serial_dir/mono.config"
cat >> "$mono_serial_dir/mono.config" <<'MAP'
	<dllmap dll="MonoPosixHelper">
		<dllentry dll="libc.so.6" name="set_signal" target="getpid"/>
	</dllmap>
	<dllmap dll="MonoPosixHelper" target="$mono_libdir/libMonoPosixHelper.so" os="!windows" />
</configuration>
MAP
export MONO_CONFIG="$mono_serial_dir/mono.config"
