// Map page of MapsWindow: the window calls these functions through ExecuteScriptAsync.
// getLocationsBy... answer false until the map has loaded; getLatLngString answers the
// marker's position as "(lat, lng)", empty until one is found.
var map = null;
var geocoder = null;
var marker = null;
var latLngString = "";

function initMap() {
    map = new google.maps.Map(document.getElementById("map"), { zoom: 16, center: { lat: 0, lng: 0 } });
    geocoder = new google.maps.Geocoder();
}

function showPosition(position, title) {
    map.setCenter(position);
    if (marker !== null) marker.setMap(null);
    marker = new google.maps.Marker({ map: map, position: position, title: title, draggable: true });
    marker.addListener("dragend", function () { latLngString = marker.getPosition().toString(); });
    latLngString = position.toString();
}

function getLocationsByAddress(street, zip, place, companyName) {
    if (geocoder === null) return false;
    geocoder.geocode({ address: street + ", " + zip + " " + place }, function (results, status) {
        if (status === "OK") showPosition(results[0].geometry.location, companyName);
    });
    return true;
}

function getLocationsByLatLng(street, zip, place, geoPos, companyName) {
    if (map === null) return false;
    var parts = geoPos.replace(/[()]/g, "").split(",");
    showPosition(new google.maps.LatLng(parseFloat(parts[0]), parseFloat(parts[1])), companyName);
    return true;
}

function getLatLngString() {
    return latLngString;
}
